' Sizes the actual flow rates for every HVAC system in a TPDx model and writes the results onto
' each member zone and onto the fans, terminals or optimiser of that system or member. Hourly and
' cooling values come first from a DictionaryGenObj. Systems sized zone by zone look these values
' up by zone GUID, and systems sized as a group look them up by system TPDxGUID. A Select on the
' system type then chooses which NCMEquation variant turns FAR values, SCR and fan SFP into the
' zone's ActualFPS. A last pass over the plantroom circuits sets boiler and heat exchanger
' setpoints, and an optional BackgroundWorker is polled between stages so that a cancel can stop
' the work.
Imports TPDx

Partial Public Class Building
    Implements IXmlSerialise

#Region "Calculation Methods"

#Region "Size Flow Rates - Actual Equations"

    ''' <summary>
    ''' Works in three ordered stages: build the load dictionaries, size every system, then set
    ''' circuit setpoints. Precondition: each zone GUID or system TPDxGUID that a branch reads must
    ''' be a key in the matching dictionary, because the Dictionary indexer throws
    ''' KeyNotFoundException on a missing key. Passing Nothing for bgw turns off every cancellation
    ''' check, so the method then always runs to the end.
    ''' </summary>
    Private Sub SizeFlowRatesActual(ByVal tpdxModel As Model, Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing)
        'Create and fill temporary dictionaries for P(S)H and P(S)C from calculations steps 
        'These dictionaries have the tsd Guid as the key
        Dim objDictionaryGen As New DictionaryGenObj
        ' This must run before the four Get...Dict calls below, because they read what it fills.
        ' It is passed bgw as well, so the dictionary build also receives the worker.
        objDictionaryGen.GenerateDictionaries(tpdxModel, bgw)

        ' A cancel seen here exits before any zone, fan, optimiser or circuit has been written, so
        ' the model keeps its earlier values.
        If bgw IsNot Nothing Then
            If bgw.CancellationPending Then Exit Sub
        End If

        ' The PS dictionaries are keyed by zone GUID and serve the per-zone branches (rooftop,
        ' chilled beam, displacement, fancoil, mixed mode, VRF). The PG dictionaries are keyed by
        ' system TPDxGUID and serve the grouped branches (CAV terminal, CAV reheat, FATVAV, VAV,
        ' mech vent recirc).
        Dim dctPsH As Dictionary(Of String, Double) = objDictionaryGen.GetPSHDict
        Dim dctPsC As Dictionary(Of String, Double) = objDictionaryGen.GetPSCDict
        Dim dctPgH As Dictionary(Of String, Double) = objDictionaryGen.GetPGHDict
        Dim dctPgC As Dictionary(Of String, Double) = objDictionaryGen.GetPGCDict

        ' Cancellation is checked once per system. A cancel partway through leaves the systems
        ' already visited updated and the later ones untouched, and the circuit setpoint pass
        ' below is then skipped entirely.
        For Each objSys As HVACSystem In tpdxModel.Systems
            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then Exit Sub
            End If

            ' Null entries in the Systems collection are passed over, so they never reach the
            ' RegsObject cast.
            If objSys Is Nothing Then Continue For
            ' The BRUKL_System supplies the demand-control coefficient used by NCMEquation13 in
            ' every branch that computes a demand-controlled flow. It also holds the two type
            ' settings that decide whether NCMEquation8 to 11 are fed FARmax or the
            ' demand-controlled flow. A system type with no Case below is skipped without any
            ' change.
            Dim brukl_sys As BRUKL_System = objSys.RegsObject
            Select Case objSys.Type
                Case tpdxEnums.SystemType.sysCAVRooftop
                    ' Per-zone sizing: each rooftop member is sized from its own zone's load
                    ' values and its own fresh air and extract fans.
                    For Each objMember As sysCAVRooftopMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        ' Both lookups use the member's zone GUID. A zone that is missing from
                        ' either PS dictionary raises KeyNotFoundException here.
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        ' Cooling counts as required only when the cooling value is strictly
                        ' positive, so zero or negative values give False.
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        ' The zone SCR comes from the hourly and cooling values through
                        ' NCMEquation12. It is kept on the zone because it also sets the fan flow
                        ' floor below.
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        ' A per-zone system stores its SCR in ActualSCR and zeroes ActualGroupSCR.
                        ' The grouped branches do the reverse, so a zone carries only one of the
                        ' two.
                        currentZone.ActualGroupSCR = 0

                        ' The demand-controlled flow is derived from the system coefficient and
                        ' the zone's FARlower and FARmax. It is used both as an optional input to
                        ' the equation and as the minimum fresh air.
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' The default input is FARmax. It is replaced by the demand-controlled
                        ' flow only when demand control is not None and air flow regulation is
                        ' Optimiser. For example, demand control None with an Optimiser keeps
                        ' FARmax, and any other demand control without an Optimiser also keeps
                        ' FARmax.
                        Dim ActualFlowPerSecond As Double = NCMEquation9(currentZone.FARmax, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation9(DemandControlledFlowRate, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                            End If
                        End If
                        ' The first argument was chosen above, so ActualFPS holds whichever
                        ' equation result applies.
                        currentZone.ActualFPS = ActualFlowPerSecond

                        ' Both fans and the optimiser maximum take the larger of the demand flow
                        ' and the SCR. For example, a demand flow of 0.4 and an SCR of 0.6 give
                        ' 0.6. MinFreshAir gets the demand flow alone, which keeps MinFreshAir no
                        ' greater than MaxFreshAir.
                        objMember.FreshAirFan.FlowRate = Math.Max(DemandControlledFlowRate, actualSCR)
                        objMember.Optimiser.MaxFreshAir = Math.Max(DemandControlledFlowRate, actualSCR)
                        objMember.ExtractFan.FlowRate = Math.Max(DemandControlledFlowRate, actualSCR)
                        objMember.Optimiser.MinFreshAir = DemandControlledFlowRate
                    Next
                Case tpdxEnums.SystemType.sysCAVTerminal
                    ' This is an implicit narrowing conversion. It depends on the Type value
                    ' matching the object's runtime class, and a mismatch throws
                    ' InvalidCastException at run time.
                    Dim objSyscav As sysCAVTerminal = objSys
                    ' Grouped sizing: the load values are looked up once by the system's TPDxGUID,
                    ' so the whole system shares one SCR.
                    Dim PsHourly As Double = dctPgH(objSys.TPDxGUID)
                    Dim PsCooling As Double = dctPgC(objSys.TPDxGUID)
                    ' The system-level SCR is computed once, before the member loop, because every
                    ' member zone receives this same value.
                    Dim SysActualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                    Dim SysActualDemandControlledFlowRate As Double = 0
                    Dim SysMaxFARFlowRate As Double = 0
                    ' The first pass sums the members' demand flows and FARmax values. For
                    ' example, zones with FARmax 0.3 and 0.5 give a SysMaxFARFlowRate of 0.8.
                    ' Because PsCooling is system-wide, every member zone gets the same
                    ' bCoolingRequired value.
                    For Each objMember As sysCAVTerminalMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        SysActualDemandControlledFlowRate += DemandControlledFlowRate
                        SysMaxFARFlowRate += currentZone.FARmax
                    Next
                    Dim ActualFlowPerSecond As Double
                    ' The summed FARmax, or the summed demand flow under the same demand-control
                    ' and Optimiser rule as the per-zone branches, goes into NCMEquation9 with the
                    ' system's own fan SFPs rather than any member's fans.
                    ActualFlowPerSecond = NCMEquation9(SysMaxFARFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                    If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                        If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                            ActualFlowPerSecond = NCMEquation9(SysActualDemandControlledFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                        End If
                    End If

                    ' A second pass is needed because the system result exists only after every
                    ' member has been summed. Each zone then receives the same ActualFPS, a zero
                    ' ActualSCR and the system SCR as ActualGroupSCR.
                    For Each objMember As sysCAVTerminalMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.ActualFPS = ActualFlowPerSecond
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = SysActualSCR
                    Next
                    ' The optimiser minimum is the summed demand flow. The maximum and both system
                    ' fans take the larger of the system SCR and that sum. For example, an SCR of
                    ' 1.1 and a summed demand of 0.8 give 1.1.
                    objSyscav.Optimiser.MinFreshAir = SysActualDemandControlledFlowRate
                    objSyscav.Optimiser.MaxFreshAir = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.FreshAirFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.ExtractFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                Case tpdxEnums.SystemType.sysCAVReheat
                    ' This uses the same two-pass grouped sizing as the CAV terminal branch: look
                    ' up by system GUID, sum over members, run NCMEquation9 once, then write
                    ' results back to the zones.
                    Dim objSyscav As sysCAVReheat = objSys
                    Dim PsHourly As Double = dctPgH(objSys.TPDxGUID)
                    Dim PsCooling As Double = dctPgC(objSys.TPDxGUID)
                    Dim SysActualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                    Dim SysActualDemandControlledFlowRate As Double = 0
                    Dim SysMaxFARFlowRate As Double = 0
                    For Each objMember As sysCAVReheatMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        SysActualDemandControlledFlowRate += DemandControlledFlowRate
                        SysMaxFARFlowRate += currentZone.FARmax
                    Next
                    ' The input is chosen as in the other grouped branches. The summed FARmax is
                    ' replaced by the summed demand flow only under active demand control together
                    ' with an Optimiser.
                    Dim ActualFlowPerSecond As Double = NCMEquation9(SysMaxFARFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                    If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                        If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                            ActualFlowPerSecond = NCMEquation9(SysActualDemandControlledFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                        End If
                    End If
                    For Each objMember As sysCAVReheatMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.ActualFPS = ActualFlowPerSecond
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = SysActualSCR
                    Next
                    ' The optimiser and fan settings follow the same rule as the CAV terminal
                    ' branch, so MinFreshAir never exceeds MaxFreshAir.
                    objSyscav.Optimiser.MinFreshAir = SysActualDemandControlledFlowRate
                    objSyscav.Optimiser.MaxFreshAir = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.FreshAirFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.ExtractFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                    ' Per-zone sizing with NCMEquation10. The fresh air and extract fans carry
                    ' only the demand flow, and the SCR enters through the terminal flow rate.
                    For Each objMember As sysChilledCeilingChilledBeamMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' NCMEquation10 takes the same three inputs as NCMEquation9, and FARmax is
                        ' swapped for the demand flow under the usual demand-control and Optimiser
                        ' rule.
                        Dim ActualFlowPerSecond As Double = NCMEquation10(currentZone.FARmax, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation10(DemandControlledFlowRate, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                            End If
                        End If
                        currentZone.ActualFPS = ActualFlowPerSecond
                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        ' The terminal flow is the larger of the demand flow and the SCR. When the
                        ' two are equal the Else branch runs, but it yields the same value.
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFlowRate = actualSCR
                        End If
                    Next
                Case tpdxEnums.SystemType.sysDisplacementVent
                    ' Per-zone sizing with NCMEquation11, which takes no SCR. Only the flow input
                    ' and the summed fan SFP matter here.
                    For Each objMember As sysDisplacementVentMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' The SCR is still computed and stored on the zone above, but it does not
                        ' feed this equation.
                        Dim ActualFlowPerSecond As Double = NCMEquation11(currentZone.FARmax, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation11(DemandControlledFlowRate, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                            End If
                        End If
                        ' Both fans get the demand flow. The SCR does not raise either fan here,
                        ' unlike the rooftop branch.
                        currentZone.ActualFPS = ActualFlowPerSecond
                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                    Next
                Case tpdxEnums.SystemType.sysExtractOnly
                    ' Extract-only zones never require cooling and take no load values, so these
                    ' zones need no entry in any dictionary.
                    For Each objMember As sysExtractOnlyMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.bCoolingRequired = False
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        ' The extract fan flow can only be raised to the demand flow, never
                        ' lowered. A fan already above the demand flow keeps its existing rate.
                        If DemandControlledFlowRate > objMember.ExtractFan.FlowRate Then
                            objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        End If
                        ' ActualFPS is fan flow times extract SFP, computed directly without an
                        ' NCM equation. For example, a flow of 0.5 and an SFP of 1.2 give 0.6. It
                        ' uses the flow after the raise above.
                        currentZone.ActualFPS = (objMember.ExtractFan.FlowRate * objMember.ExtractFan.SFP)
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = 0
                    Next
                Case tpdxEnums.SystemType.sysFancoil
                    ' Per-zone sizing with NCMEquation8. The terminal fan SFP is passed separately
                    ' from the summed fresh air and extract SFP.
                    For Each objMember As sysFancoilMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' The usual rule applies: FARmax is replaced by the demand flow only under
                        ' active demand control with an Optimiser.
                        Dim ActualFlowPerSecond As Double = NCMEquation8(currentZone.FARmax, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation8(DemandControlledFlowRate, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                            End If
                        End If

                        currentZone.ActualFPS = ActualFlowPerSecond

                        ' The fresh air and extract fans get the demand flow, while the terminal
                        ' fan takes the larger of the demand flow and the SCR.
                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFan.FlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFan.FlowRate = actualSCR
                        End If

                    Next
                Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                    ' Same sizing as the fancoil branch, but PsCooling is fixed at 0 and no PSC
                    ' lookup is made, so the zone needs only a PSH entry. This branch does not
                    ' write bCoolingRequired.
                    For Each objMember As sysFancoilHeatingOnlyMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = 0
                        ' With PsCooling fixed at 0, the SCR depends only on the hourly value
                        ' passed to NCMEquation12.
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        Dim ActualFlowPerSecond As Double = NCMEquation8(currentZone.FARmax, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation8(DemandControlledFlowRate, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                            End If
                        End If

                        currentZone.ActualFPS = ActualFlowPerSecond

                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        ' The terminal fan takes the larger of the demand flow and the SCR, as in
                        ' the fancoil branch.
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFan.FlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFan.FlowRate = actualSCR
                        End If

                    Next
                Case tpdxEnums.SystemType.sysFATVAV
                    ' Grouped sizing identical to the CAV terminal branch, with a lookup by system
                    ' GUID and NCMEquation9 run once on member totals.
                    Dim objSyscav As sysFATVAV = objSys
                    Dim PsHourly As Double = dctPgH(objSys.TPDxGUID)
                    Dim PsCooling As Double = dctPgC(objSys.TPDxGUID)
                    Dim SysActualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                    Dim SysActualDemandControlledFlowRate As Double = 0
                    Dim SysMaxFARFlowRate As Double = 0
                    For Each objMember As sysFATVAVMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        SysActualDemandControlledFlowRate += DemandControlledFlowRate
                        SysMaxFARFlowRate += currentZone.FARmax
                    Next
                    Dim ActualFlowPerSecond As Double
                    ActualFlowPerSecond = NCMEquation9(SysMaxFARFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                    If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                        If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                            ActualFlowPerSecond = NCMEquation9(SysActualDemandControlledFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                        End If
                    End If

                    ' Every member zone receives the system-wide ActualFPS and SCR, and its own
                    ' ActualSCR is zeroed.
                    For Each objMember As sysFATVAVMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.ActualFPS = ActualFlowPerSecond
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = SysActualSCR
                    Next
                    ' The optimiser minimum is the summed demand flow, and the maximum and both
                    ' fans take the larger of the system SCR and that sum.
                    objSyscav.Optimiser.MinFreshAir = SysActualDemandControlledFlowRate
                    objSyscav.Optimiser.MaxFreshAir = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.FreshAirFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.ExtractFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                Case tpdxEnums.SystemType.sysMechVent
                    ' Per-zone mechanical ventilation: no load values are read, cooling is never
                    ' required, and both fans are set to the demand flow before the equation runs.
                    For Each objMember As sysMechVentMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.bCoolingRequired = False
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate

                        ' NCMEquation11 takes no SCR, and its input switches from FARmax to the
                        ' demand flow only under active demand control with an Optimiser.
                        Dim ActualFlowPerSecond As Double = NCMEquation11(currentZone.FARmax, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation11(DemandControlledFlowRate, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                            End If
                        End If
                        currentZone.ActualFPS = ActualFlowPerSecond
                        ' With no SCR in this branch, both ActualSCR and ActualGroupSCR are
                        ' zeroed.
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = 0
                    Next
                Case tpdxEnums.SystemType.sysMechVentRecirc
                    ' Grouped sizing that reads only the PGH dictionary. Cooling is fixed at 0, so
                    ' the system needs no PGC entry and every member zone is marked as not
                    ' requiring cooling.
                    Dim objSysMVR As sysMechVentRecirc = objSys
                    Dim PsHourly As Double = dctPgH(objSys.TPDxGUID)
                    Dim PsCooling As Double = 0
                    Dim SysActualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                    Dim SysActualDemandControlledFlowRate As Double = 0
                    Dim SysMaxFARFlowRate As Double = 0
                    For Each objMember As sysMechVentRecircMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.bCoolingRequired = False
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        SysActualDemandControlledFlowRate += DemandControlledFlowRate
                        SysMaxFARFlowRate += currentZone.FARmax
                    Next

                    ' NCMEquation9 runs on the member totals with the system's own fan SFPs, as in
                    ' the other grouped branches.
                    Dim ActualFlowPerSecond As Double = NCMEquation9(SysMaxFARFlowRate, SysActualSCR, objSysMVR.FreshAirFan.SFP + objSysMVR.ExtractFan.SFP)
                    If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                        If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                            ActualFlowPerSecond = NCMEquation9(SysActualDemandControlledFlowRate, SysActualSCR, objSysMVR.FreshAirFan.SFP + objSysMVR.ExtractFan.SFP)
                        End If
                    End If

                    For Each objMember As sysMechVentRecircMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.ActualFPS = ActualFlowPerSecond
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = SysActualSCR
                    Next
                    ' The optimiser and fan settings follow the grouped rule: the minimum is the
                    ' summed demand flow, and the maximum is the larger of that sum and the system
                    ' SCR.
                    objSysMVR.Optimiser.MinFreshAir = SysActualDemandControlledFlowRate
                    objSysMVR.Optimiser.MaxFreshAir = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSysMVR.FreshAirFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSysMVR.ExtractFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                Case tpdxEnums.SystemType.sysMixedMode
                    ' Per-zone sizing identical to the fancoil branch: NCMEquation8, the terminal
                    ' fan at the larger of the demand flow and the SCR, and the other fans at the
                    ' demand flow.
                    For Each objMember As sysMixedModeMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' The same demand-control and Optimiser rule decides whether FARmax or the
                        ' demand flow enters NCMEquation8.
                        Dim ActualFlowPerSecond As Double = NCMEquation8(currentZone.FARmax, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation8(DemandControlledFlowRate, actualSCR, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP, objMember.TerminalFan.SFP)
                            End If
                        End If
                        currentZone.ActualFPS = ActualFlowPerSecond

                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFan.FlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFan.FlowRate = actualSCR
                        End If
                    Next
                Case tpdxEnums.SystemType.sysNatVent
                    ' Natural ventilation zones get every sized value set to zero and no cooling
                    ' requirement, and no dictionary is read.
                    For Each objMember As sysNatVentMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.bCoolingRequired = False
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = 0
                        currentZone.ActualFPS = 0
                    Next
                Case tpdxEnums.SystemType.sysVAV
                    ' Grouped sizing identical to the CAV terminal branch.
                    Dim objSyscav As sysVAV = objSys
                    Dim PsHourly As Double = dctPgH(objSys.TPDxGUID)
                    Dim PsCooling As Double = dctPgC(objSys.TPDxGUID)
                    Dim SysActualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                    Dim SysActualDemandControlledFlowRate As Double = 0
                    Dim SysMaxFARFlowRate As Double = 0
                    For Each objMember As sysVAVMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        SysActualDemandControlledFlowRate += DemandControlledFlowRate
                        SysMaxFARFlowRate += currentZone.FARmax
                    Next
                    Dim ActualFlowPerSecond As Double
                    ActualFlowPerSecond = NCMEquation9(SysMaxFARFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                    If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                        If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                            ActualFlowPerSecond = NCMEquation9(SysActualDemandControlledFlowRate, SysActualSCR, objSyscav.FreshAirFan.SFP + objSyscav.ExtractFan.SFP)
                        End If
                    End If

                    ' The system-wide results are written back to every member zone after the
                    ' totals are known.
                    For Each objMember As sysVAVMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.ActualFPS = ActualFlowPerSecond
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = SysActualSCR
                    Next
                    ' The optimiser and fans are set from the system SCR and the summed demand
                    ' flow, as in the other grouped branches.
                    objSyscav.Optimiser.MinFreshAir = SysActualDemandControlledFlowRate
                    objSyscav.Optimiser.MaxFreshAir = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.FreshAirFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                    objSyscav.ExtractFan.FlowRate = Math.Max(SysActualSCR, SysActualDemandControlledFlowRate)
                Case tpdxEnums.SystemType.sysVRF
                    ' Per-zone sizing without any NCM flow equation. ActualFPS is always 0 for
                    ' these zones, while the SCR is still computed and stored.
                    For Each objMember As sysVRFMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim ActualFlowPerSecond As Double = 0
                        currentZone.ActualFPS = ActualFlowPerSecond

                        ' The demand flow goes to the member's FreshAirFlowRate property instead
                        ' of to fan objects, and the terminal takes the larger of the demand flow
                        ' and the SCR.
                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)
                        objMember.FreshAirFlowRate = DemandControlledFlowRate
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFlowRate = actualSCR
                        End If
                    Next
                Case tpdxEnums.SystemType.sysVRFMechVent
                    ' Combines the mechanical ventilation sizing (NCMEquation11 on FARmax or the
                    ' demand flow) with the VRF terminal rule of the larger of the demand flow and
                    ' the SCR.
                    For Each objMember As sysVRFMechVentMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        Dim PsHourly As Double = dctPsH(objMember.Zone.GUID)
                        Dim PsCooling As Double = dctPsC(objMember.Zone.GUID)
                        If PsCooling > 0 Then
                            currentZone.bCoolingRequired = True
                        Else
                            currentZone.bCoolingRequired = False
                        End If
                        Dim actualSCR As Double = NCMEquation12(PsHourly, PsCooling)
                        currentZone.ActualSCR = actualSCR

                        currentZone.ActualGroupSCR = 0

                        Dim DemandControlledFlowRate As Double = NCMEquation13(brukl_sys.DemandControlType.Coefficient, currentZone.FARlower, currentZone.FARmax)

                        ' NCMEquation11 takes no SCR, so the SCR computed above only affects
                        ' ActualSCR and the terminal flow.
                        Dim ActualFlowPerSecond As Double = NCMEquation11(currentZone.FARmax, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                        If brukl_sys.DemandControlType.Type <> DemandControlType.None Then
                            If brukl_sys.AirFlowRegulationType.Type = AirFlowRegulationType.Optimiser Then
                                ActualFlowPerSecond = NCMEquation11(DemandControlledFlowRate, objMember.FreshAirFan.SFP + objMember.ExtractFan.SFP)
                            End If
                        End If
                        currentZone.ActualFPS = ActualFlowPerSecond
                        ' Both fans get the demand flow, and the terminal flow may be higher when
                        ' the SCR exceeds it.
                        objMember.FreshAirFan.FlowRate = DemandControlledFlowRate
                        objMember.ExtractFan.FlowRate = DemandControlledFlowRate
                        If DemandControlledFlowRate > actualSCR Then
                            objMember.TerminalFlowRate = DemandControlledFlowRate
                        Else
                            objMember.TerminalFlowRate = actualSCR
                        End If
                    Next
                Case tpdxEnums.SystemType.sysOccupiedAndUnheated
                    ' Occupied unheated zones are zeroed like natural ventilation, with no cooling
                    ' and no dictionary reads.
                    For Each objMember As sysOccupiedUnheatedMember In objSys.Members
                        Dim currentZone As Zone = GetZoneByGUID(objMember.Zone.GUID)
                        currentZone.bCoolingRequired = False
                        currentZone.ActualFPS = 0
                        currentZone.ActualSCR = 0
                        currentZone.ActualGroupSCR = 0
                    Next
            End Select
        Next

        ' Second pass, over the plantroom circuits, with its own per-circuit cancellation check.
        ' It runs only after every system has been sized, and null circuit entries are skipped.
        For Each circ As BaseCircuit In tpdxModel.Plantroom.Circuits
            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then Exit Sub
            End If

            If circ Is Nothing Then Continue For
            Select Case circ.Type
                ' Case branches with no body match their circuit type and make no change. Any
                ' circuit type not listed at all is also left unchanged.
                Case tpdxEnums.CircuitType.thcircDistributionExt
                Case tpdxEnums.CircuitType.thcircMainsCold
                Case tpdxEnums.CircuitType.thcircMainsHot
                Case tpdxEnums.CircuitType.H_OneBoiler
                    ' Single-boiler circuits get a boiler setpoint of 71. The implicit conversion
                    ' depends on the Type value matching the runtime class.
                    Dim c As hcircOneBoiler = circ
                    c.Boiler.Setpoint = 71
                Case tpdxEnums.CircuitType.HD_BoilerTank
                    Dim dc As hdcircBoilerTank = circ
                    ' Each boiler-and-tank variant sets the setpoint on the boiler inside its
                    ' HeatingCircuit, read as an hcircOneBoiler.
                    Dim c As hcircOneBoiler = dc.HeatingCircuit
                    c.Boiler.Setpoint = 71
                Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                    Dim dc As hdcircBoiler1TankSHW = circ
                    ' Same setpoint path as the boiler tank circuit, reached through this type's
                    ' HeatingCircuit.
                    Dim c As hcircOneBoiler = dc.HeatingCircuit
                    c.Boiler.Setpoint = 71
                Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                    Dim dc As hdcircBoiler2TankSHW = circ
                    ' Same setpoint path again, for the two-tank variant.
                    Dim c As hcircOneBoiler = dc.HeatingCircuit
                    c.Boiler.Setpoint = 71
                Case tpdxEnums.CircuitType.HD_BoilerCHP
                    Dim dc As hdcircBoilerCHP = circ
                    ' CHP circuits expose a heating circuit with both a boiler and a heat
                    ' exchanger, and both receive a setpoint of 71.
                    Dim c As hcircBoilerCHPPort = dc.HeatingCircuit
                    c.Boiler.Setpoint = 71
                    c.HeatExchanger.Setpoint = 71
                Case tpdxEnums.CircuitType.thdcircGeothermalHP
                Case tpdxEnums.CircuitType.thdcircWaterBodyHP
                Case tpdxEnums.CircuitType.thdcircBoilerTrigenCHPPort
                Case tpdxEnums.CircuitType.thdcircAirHP
                Case tpdxEnums.CircuitType.thdcircFourPipeAirHP
                Case tpdxEnums.CircuitType.thdcicrAirHPHRC
                Case tpdxEnums.CircuitType.thdcircFourPipeAirHPHRC
                Case tpdxEnums.CircuitType.thdcircVRF
                Case tpdxEnums.CircuitType.thdcircVRFHRC
                Case tpdxEnums.CircuitType.thdcircDistributionMain
                Case tpdxEnums.CircuitType.HDC_CHP
                    ' This type is converted to trigenCHPAbs, but its HeatingCircuit is handled
                    ' exactly as in the HD_BoilerCHP branch, with the boiler and heat exchanger
                    ' both set to 71.
                    Dim dc As trigenCHPAbs = circ
                    Dim c As hcircBoilerCHPPort = dc.HeatingCircuit
                    c.Boiler.Setpoint = 71
                    c.HeatExchanger.Setpoint = 71
                Case tpdxEnums.CircuitType.thccircAbsorption
                Case tpdxEnums.CircuitType.thccircDistributionHotCold
                Case tpdxEnums.CircuitType.thccircVapourCompression
                Case tpdxEnums.CircuitType.thdcircDistributionHotCold

            End Select
        Next
    End Sub

#End Region

#End Region

End Class
