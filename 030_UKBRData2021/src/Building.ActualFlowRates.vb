' Sizes the actual air-side flow rates of a TPDx model zone by zone, writes the results onto this
' building's Zone objects and back into the model's system members, and then sets fixed boiler
' setpoints on some plant circuit types. A DictionaryGenObj is built first and supplies five
' GUID-keyed lookup tables: three keyed by zone GUID and two keyed by system GUID. Each system is
' then handled by its type. Zone-level systems derive a supply rate per zone with NCMEquation12
' and a demand-controlled fresh-air rate. Air-handler systems first total their zones' rates and
' then give every member one shared fan power density. The tables must exist before any system is
' visited, and an optional BackgroundWorker can stop the run between systems or circuits, leaving
' earlier writes in place.
Option Explicit On

Imports System.Math
Imports System.Windows.Forms
Imports System.ComponentModel
Imports SpreadsheetLight
Imports TPDx2021
Imports System.Runtime.InteropServices

Partial Public Class Building
    Implements TPDx2021.IXmlSerialise


    ''' <summary>
    ''' Returns nothing; every result is a side effect on Zone fields and on member, system and
    ''' circuit objects of the model. With the default Nothing worker, every cancellation check
    ''' below is skipped and the method always runs to the end.
    ''' </summary>
    Private Sub SizeFlowRatesActual(ByVal tpdxModel As TPDx2021.Model, Optional ByVal bgw As BackgroundWorker = Nothing)

        ' All per-zone and per-system lookups below read from this object, so it must be filled
        ' before the system loop starts; the same worker is passed on to the generation step.
        Dim sysChecker As New DictionaryGenObj
        sysChecker.GenerateDictionaries(tpdxModel, bgw)

        ' Checked straight after generation, so a cancel requested during that step ends the
        ' method before it changes any zone or model value.
        If bgw IsNot Nothing Then
            If bgw.CancellationPending = True Then
                Exit Sub
            End If
        End If

        ' Values read into the ...HFPS2 variables and passed as the first argument of
        ' NCMEquation12. Keyed by zone GUID; Item raises KeyNotFoundException when a member's zone
        ' has no entry.
        Dim hcv As Dictionary(Of String, Double) = sysChecker.GetPSHDict
        ' Values read into the ...CFPS2 variables, the second argument of NCMEquation12, also
        ' keyed by zone GUID. The heating-only fancoil case never reads this table and passes 0
        ' instead.
        Dim ccv As Dictionary(Of String, Double) = sysChecker.GetPSCDict
        ' Used only in the "> 0" tests that set bCoolingRequired; a value of zero or less gives
        ' False. It never enters a flow or fan power calculation.
        Dim primcv As Dictionary(Of String, Double) = sysChecker.GetMSCDict
        ' Keyed by system TPDxGUID, not zone GUID. CAVTerminal, CAVReheat and MechVentRecirc read
        ' it to form a group SCR.
        Dim ghv As Dictionary(Of String, Double) = sysChecker.GetPGHDict
        ' System-keyed second input to the group SCR, read only by CAVTerminal and CAVReheat;
        ' MechVentRecirc passes 0 in its place.
        Dim gcv As Dictionary(Of String, Double) = sysChecker.GetPGCDict

        ' Systems are processed in model order. A zone listed in more than one system ends with
        ' the values of the last system that writes it, because each case overwrites the zone
        ' fields.
        For Each tpdxSystem In tpdxModel.Systems
            ' Checked once per system, so a cancel takes effect between systems: zones of systems
            ' already handled keep their new values, and the plant setpoint section is not
            ' reached.
            If bgw IsNot Nothing Then
                If bgw.CancellationPending = True Then
                    Exit Sub
                End If
            End If
            ' Nothing entries in the system collection are skipped.
            If tpdxSystem IsNot Nothing Then
                ' Each system that reaches a demand-control case needs a BRUKL_System here. Its
                ' DemandControl gives the demand-controlled fresh-air rate and the fan power
                ' proportion used by every listed case except ExtractOnly, NatVent and
                ' UnoccupiedUnheated.
                Dim tpdxRegsSys As TPDx2021.BRUKL_System = CType(tpdxSystem.RegsObject, TPDx2021.BRUKL_System)
                ' This pass covers members of every system type before the type switch. Additional
                ' extract values are therefore set for natural ventilation, unoccupied and
                ' unlisted types too.
                For Each tpdxSystemMember In tpdxSystem.Members
                    ' Maps the model member to this building's Zone through the member's zone
                    ' GUID. The writes below go to that Zone object.
                    Dim myZone As Zone = Me.GetZoneByGUID(tpdxSystemMember.Zone.GUID)
                    Dim memHasExtract As Boolean = tpdxSystemMember.HasAdditionalExtract
                    If memHasExtract = True Then
                        ' Fan power density for the extra extract comes only from that extract's
                        ' own flow rate and SFP; the system type plays no part.
                        myZone.ActualAdditionalExtractFPS = SBEMFanPowerDensity.CalculateExtractOnlyFanPowerDensity(tpdxSystemMember.AdditionalExtract.FlowRate, tpdxSystemMember.AdditionalExtract.SFP)
                        myZone.ActualAdditionalExtractSFP = tpdxSystemMember.AdditionalExtract.SFP
                        myZone.ActualAdditionalExtractFlowRate = tpdxSystemMember.AdditionalExtract.FlowRate
                    Else
                        ' All three fields are set to 0 instead of being left alone, so no earlier
                        ' value stays on a zone whose member has no additional extract.
                        myZone.ActualAdditionalExtractFPS = 0
                        myZone.ActualAdditionalExtractSFP = 0
                        myZone.ActualAdditionalExtractFlowRate = 0

                    End If
                Next
                ' There is no Case Else. A system type not listed here gets only the
                ' additional-extract values above, and its zones' other Actual fields keep
                ' whatever they held.
                Select Case tpdxSystem.Type
                    ' Zone-level case: each rooftop member is sized from its own zone alone, with
                    ' no totals across members.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysCAVRooftop
                        ' The typed For Each variable casts every member to sysCAVRooftopMember,
                        ' so a member of another type raises InvalidCastException. The same holds
                        ' for each typed loop below.
                        For Each rooftopMember As TPDx2021.sysCAVRooftopMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(rooftopMember.Zone.GUID)
                            ' Item raises KeyNotFoundException if the zone GUID is missing, so
                            ' every rooftop zone must be in the heating and cooling tables.
                            Dim rooftopHFPS2 As Double = hcv.Item(rooftopMember.Zone.GUID)
                            Dim rooftopCFPS2 As Double = ccv.Item(rooftopMember.Zone.GUID)
                            ' Cooling is marked as required only when the table value is strictly
                            ' positive.
                            If primcv.Item(rooftopMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If

                            ' The zone supply rate combines the heating and cooling values. It is
                            ' kept per zone because this system type has no shared air handler.
                            Dim zoneSCR As Double = NCMEquation12(rooftopHFPS2, rooftopCFPS2)
                            myZone.ActualSCR = zoneSCR
                            ' Zone-level cases store the SCR in ActualSCR and set the group field
                            ' to 0, and air-handler cases do the opposite. For every listed type,
                            ' at most one of the two fields is non-zero.
                            myZone.ActualGroupSCR = 0
                            ' Argument order is (FARmax, FARmin). Although named a maximum, the
                            ' result is the demand-controlled fresh-air rate, and it later becomes
                            ' the optimiser minimum.
                            Dim rooftopMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            ' Auxiliary fresh-air flow is FARmax scaled by the factor
                            ' DemandControl gives for (FARmax, demand-controlled rate). For
                            ' example, FARmax 0.10 and a factor of 0.6 give 0.06. Despite the FPS
                            ' in its name, this value is a flow and is stored in ActualFARAux.
                            Dim rooftopFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, rooftopMaxFlowRate)
                            ' For rooftop units, the recorded system SFP is the sum of the
                            ' fresh-air and extract fan SFPs, with no terminal fan.
                            myZone.ActualSystemSFP = rooftopMember.FreshAirFan.SFP + rooftopMember.ExtractFan.SFP
                            ' Equation FPS2 takes the auxiliary flow, the zone SCR and the
                            ' combined fresh-air and extract SFP. The terminal fan term is 0.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, rooftopFreshAuxFPS, zoneSCR, rooftopMember.FreshAirFan.SFP + rooftopMember.ExtractFan.SFP, 0)
                            myZone.ActualFARAux = rooftopFreshAuxFPS
                            ' Both fans and the optimiser maximum get the larger of the
                            ' demand-controlled rate and the zone SCR. For example, 0.08 and 0.25
                            ' give 0.25 on all three, while MinFreshAir below stays at 0.08.
                            rooftopMember.FreshAirFan.FlowRate = Max(rooftopMaxFlowRate, zoneSCR)
                            rooftopMember.Optimiser.MaxFreshAir = Max(rooftopMaxFlowRate, zoneSCR)
                            rooftopMember.ExtractFan.FlowRate = Max(rooftopMaxFlowRate, zoneSCR)
                            rooftopMember.Optimiser.MinFreshAir = rooftopMaxFlowRate
                        Next
                    ' Air-handler case in two passes. The first totals the members' zone rates.
                    ' The second gives every member the same fan power density, which can only be
                    ' calculated once the totals are complete.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysCAVTerminal
                        ' The cast gives access to the AHU-level fans and optimiser, which belong
                        ' to the system object rather than to any member.
                        Dim tpdxSysCAVTerminal As TPDx2021.sysCAVTerminal = CType(tpdxSystem, TPDx2021.sysCAVTerminal)
                        ' Looked up by the system's TPDxGUID. A system without entries in both
                        ' group tables raises KeyNotFoundException.
                        Dim grpHCFPS2 As Double = ghv.Item(tpdxSystem.TPDxGUID)
                        Dim grpCCFPS2 As Double = gcv.Item(tpdxSystem.TPDxGUID)
                        ' A single SCR for the whole air handler, computed once per system rather
                        ' than per zone.
                        Dim groupSCR As Double = NCMEquation12(grpHCFPS2, grpCCFPS2)

                        ' runningMinAHURate sums the members' demand-controlled rates and
                        ' runningMaxAHURate sums their FARmax values. Both start at 0, so a system
                        ' with no members gives totals of 0.
                        Dim runningMinAHURate As Double = 0
                        Dim runningMaxAHURate As Double = 0

                        For Each tpdxSystemMember As TPDx2021.sysCAVTerminalMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxSystemMember.Zone.GUID)
                            If primcv.Item(tpdxSystemMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            ' Named a maximum, but the demand-controlled rate is added to the
                            ' minimum total on the next line.
                            Dim zoneMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            runningMinAHURate += zoneMaxFlowRate
                            runningMaxAHURate += myZone.FARmax
                        Next
                        ' For example, zones with FARmax 0.1 and 0.2 and demand-controlled rates
                        ' 0.06 and 0.12 give totals 0.3 and 0.18. The flow is then 0.3 times the
                        ' factor DemandControl returns for (0.3, 0.18).
                        Dim trueFreshAirFlow As Double = runningMaxAHURate * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(runningMaxAHURate, runningMinAHURate)
                        ' Uses the fan SFPs of the system object, not of the members, because one
                        ' air handler serves every zone in the group.
                        Dim trueFreshAirFPS As Double = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, trueFreshAirFlow, groupSCR, tpdxSysCAVTerminal.FreshAirFan.SFP + tpdxSysCAVTerminal.ExtractFan.SFP, 0)

                        ' The second pass is needed because trueFreshAirFPS depends on totals over
                        ' every member and is only known after the first loop.
                        For Each tpdxSystemMember As TPDx2021.sysCAVTerminalMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxSystemMember.Zone.GUID)
                            ' Every member zone receives the same system-wide fan power density
                            ' and auxiliary flow, not a share weighted by zone size.
                            myZone.ActualFPS = trueFreshAirFPS
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = groupSCR
                            ' For CAV terminal systems, the recorded SFP includes the member's
                            ' terminal fan. The CAV reheat case below leaves it out.
                            myZone.ActualSystemSFP = tpdxSystemMember.FreshAirFan.SFP + tpdxSystemMember.ExtractFan.SFP + tpdxSystemMember.TerminalFan.SFP
                            myZone.ActualFARAux = trueFreshAirFlow
                        Next
                        ' For example, runningMinAHURate 0.18 with groupSCR 0.5 gives 0.5 to
                        ' MaxFreshAir and both fans, while MinFreshAir stays 0.18. If groupSCR
                        ' were 0.1, all four would be 0.18.
                        tpdxSysCAVTerminal.Optimiser.MinFreshAir = runningMinAHURate
                        tpdxSysCAVTerminal.Optimiser.MaxFreshAir = Max(groupSCR, runningMinAHURate)
                        tpdxSysCAVTerminal.FreshAirFan.FlowRate = Max(groupSCR, runningMinAHURate)
                        tpdxSysCAVTerminal.ExtractFan.FlowRate = Max(groupSCR, runningMinAHURate)

                    ' Follows the CAV terminal case step for step. The only difference is the
                    ' member SFP sum, which has no terminal fan.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysCAVReheat
                        Dim tpdxSysCAVReheat As TPDx2021.sysCAVReheat = CType(tpdxSystem, TPDx2021.sysCAVReheat)
                        Dim grpHCFPS2 As Double = ghv.Item(tpdxSystem.TPDxGUID)
                        Dim grpCCFPS2 As Double = gcv.Item(tpdxSystem.TPDxGUID)
                        Dim groupSCR As Double = NCMEquation12(grpHCFPS2, grpCCFPS2)

                        Dim runningMinAHURate As Double = 0
                        Dim runningMaxAHURate As Double = 0

                        For Each tpdxSystemMember As TPDx2021.sysCAVReheatMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxSystemMember.Zone.GUID)
                            If primcv.Item(tpdxSystemMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If

                            Dim zoneMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            runningMinAHURate += zoneMaxFlowRate
                            runningMaxAHURate += myZone.FARmax

                        Next
                        Dim trueFreshAirFlow As Double = runningMaxAHURate * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(runningMaxAHURate, runningMinAHURate)
                        Dim trueFreshAirFPS As Double = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, trueFreshAirFlow, groupSCR, tpdxSysCAVReheat.FreshAirFan.SFP + tpdxSysCAVReheat.ExtractFan.SFP, 0)

                        For Each tpdxSystemMember As TPDx2021.sysCAVReheatMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxSystemMember.Zone.GUID)
                            myZone.ActualFPS = trueFreshAirFPS
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = groupSCR
                            ' Only the fresh-air and extract fan SFPs are summed here.
                            myZone.ActualSystemSFP = tpdxSystemMember.FreshAirFan.SFP + tpdxSystemMember.ExtractFan.SFP
                            myZone.ActualFARAux = trueFreshAirFlow
                        Next
                        tpdxSysCAVReheat.Optimiser.MinFreshAir = runningMinAHURate
                        tpdxSysCAVReheat.Optimiser.MaxFreshAir = Max(groupSCR, runningMinAHURate)
                        tpdxSysCAVReheat.FreshAirFan.FlowRate = Max(groupSCR, runningMinAHURate)
                        tpdxSysCAVReheat.ExtractFan.FlowRate = Max(groupSCR, runningMinAHURate)

                    ' Zone-level case using equation FPS3. Unlike the rooftop case, the fans get
                    ' the demand-controlled rate alone, and only the terminal flow can rise to the
                    ' zone SCR.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                        For Each CCMember As TPDx2021.sysChilledCeilingChilledBeamMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(CCMember.Zone.GUID)
                            Dim ccHFPS2 As Double = hcv.Item(CCMember.Zone.GUID)
                            Dim ccCFPS2 As Double = ccv.Item(CCMember.Zone.GUID)
                            If primcv.Item(CCMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            Dim zoneSCR As Double = NCMEquation12(ccHFPS2, ccCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            Dim ccMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim ccFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, ccMaxFlowRate)
                            myZone.ActualSystemSFP = CCMember.FreshAirFan.SFP + CCMember.ExtractFan.SFP
                            ' FPS3 receives the same arguments that rooftop passes to FPS2. Only
                            ' the equation selector differs.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS3, ccFreshAuxFPS, zoneSCR, CCMember.FreshAirFan.SFP + CCMember.ExtractFan.SFP, 0)
                            myZone.ActualFARAux = ccFreshAuxFPS
                            CCMember.FreshAirFan.FlowRate = ccMaxFlowRate
                            CCMember.ExtractFan.FlowRate = ccMaxFlowRate
                            ' Terminal flow is the larger of the two rates. For example, rate 0.05
                            ' and SCR 0.12 give 0.12, and rate 0.15 and SCR 0.12 give 0.15. When
                            ' the two are equal, the Else branch writes the same value.
                            If ccMaxFlowRate > zoneSCR Then
                                CCMember.TerminalFlowRate = ccMaxFlowRate
                            Else
                                CCMember.TerminalFlowRate = zoneSCR
                            End If
                        Next

                    ' Zone-level case using FPS5. The zone SCR is still calculated and stored, but
                    ' 0 is passed in its place to the fan power equation.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysDisplacementVent
                        For Each displacementMember As TPDx2021.sysDisplacementVentMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(displacementMember.Zone.GUID)
                            Dim displacementHFPS2 As Double = hcv.Item(displacementMember.Zone.GUID)
                            Dim displacementCFPS2 As Double = ccv.Item(displacementMember.Zone.GUID)
                            If primcv.Item(displacementMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            Dim zoneSCR As Double = NCMEquation12(displacementHFPS2, displacementCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            Dim displacementMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim displacementFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, displacementMaxFlowRate)
                            myZone.ActualSystemSFP = displacementMember.FreshAirFan.SFP + displacementMember.ExtractFan.SFP
                            ' The SCR argument is 0, so the fan power density depends only on the
                            ' auxiliary flow and the fresh-air plus extract SFP.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS5, displacementFreshAuxFPS, 0, displacementMember.FreshAirFan.SFP + displacementMember.ExtractFan.SFP, 0)
                            myZone.ActualFARAux = displacementFreshAuxFPS
                            displacementMember.FreshAirFan.FlowRate = displacementMaxFlowRate
                            displacementMember.ExtractFan.FlowRate = displacementMaxFlowRate
                        Next
                    ' Uses neither the lookup tables nor DemandControl. Everything comes from the
                    ' member's own extract fan, and cooling is never required.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysExtractOnly
                        For Each extractMember As TPDx2021.sysExtractOnlyMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(extractMember.Zone.GUID)
                            myZone.bCoolingRequired = False
                            ' Uses the same extract-only formula as the additional-extract pass,
                            ' fed with the member's main extract fan.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateExtractOnlyFanPowerDensity(extractMember.ExtractFan.FlowRate, extractMember.ExtractFan.SFP)
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = 0
                            myZone.ActualSystemSFP = extractMember.ExtractFan.SFP
                            ' Here the auxiliary value is the extract fan's own flow rate, not a
                            ' scaled FARmax.
                            myZone.ActualFARAux = extractMember.ExtractFan.FlowRate

                        Next
                    ' Zone-level case using FPS1. The fresh-air and extract SFPs go in as one sum,
                    ' and the terminal fan SFP goes in as its own final argument.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysFancoil
                        For Each FCMember As TPDx2021.sysFancoilMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(FCMember.Zone.GUID)
                            Dim fcHFPS2 As Double = hcv.Item(FCMember.Zone.GUID)
                            Dim fcCFPS2 As Double = ccv.Item(FCMember.Zone.GUID)
                            If primcv.Item(FCMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            Dim zoneSCR As Double = NCMEquation12(fcHFPS2, fcCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            Dim fcMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim fcFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, fcMaxFlowRate)
                            ' For fancoils, the recorded system SFP adds all three fans, although
                            ' the fan power equation gets the terminal SFP separately.
                            myZone.ActualSystemSFP = FCMember.FreshAirFan.SFP + FCMember.ExtractFan.SFP + FCMember.TerminalFan.SFP
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS1, fcFreshAuxFPS, zoneSCR, FCMember.FreshAirFan.SFP + FCMember.ExtractFan.SFP, FCMember.TerminalFan.SFP)
                            myZone.ActualFARAux = fcFreshAuxFPS
                            FCMember.FreshAirFan.FlowRate = fcMaxFlowRate
                            FCMember.ExtractFan.FlowRate = fcMaxFlowRate
                            ' The member's terminal fan takes the larger of the demand-controlled
                            ' rate and the zone SCR. The fresh-air and extract fans get only the
                            ' demand-controlled rate.
                            If fcMaxFlowRate > zoneSCR Then
                                FCMember.TerminalFan.FlowRate = fcMaxFlowRate
                            Else
                                FCMember.TerminalFan.FlowRate = zoneSCR
                            End If
                        Next
                    ' Same as the fancoil case with the cooling input fixed at 0. The SCR depends
                    ' only on the heating table, and the cooling and cooling-flag tables are never
                    ' read for these zones.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysFancoilHeatingOnly
                        For Each FCHO As TPDx2021.sysFancoilHeatingOnlyMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(FCHO.Zone.GUID)
                            Dim fchoHFPS2 As Double = hcv.Item(FCHO.Zone.GUID)
                            Dim fchoCFPS2 As Double = 0
                            Dim zoneSCR As Double = NCMEquation12(fchoHFPS2, fchoCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            ' Cooling is forced off whatever value the cooling-flag table holds
                            ' for this zone.
                            myZone.bCoolingRequired = False
                            Dim fchoMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim fchoFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, fchoMaxFlowRate)
                            myZone.ActualSystemSFP = FCHO.FreshAirFan.SFP + FCHO.ExtractFan.SFP + FCHO.TerminalFan.SFP
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS1, fchoFreshAuxFPS, zoneSCR, FCHO.FreshAirFan.SFP + FCHO.ExtractFan.SFP, FCHO.TerminalFan.SFP)
                            myZone.ActualFARAux = fchoFreshAuxFPS
                            FCHO.FreshAirFan.FlowRate = fchoMaxFlowRate
                            FCHO.ExtractFan.FlowRate = fchoMaxFlowRate
                            If fchoMaxFlowRate > zoneSCR Then
                                FCHO.TerminalFan.FlowRate = fchoMaxFlowRate
                            Else
                                FCHO.TerminalFan.FlowRate = zoneSCR
                            End If

                        Next
                    ' Air-handler case with no group tables. Each zone's SCR is calculated
                    ' separately and rolled into a system total, while the member dampers are
                    ' sized per zone.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysFATVAV
                        Dim tpdxSysFATVAV As TPDx2021.sysFATVAV = CType(tpdxSystem, TPDx2021.sysFATVAV)
                        ' runningTrueSCR sums each zone's larger of demand-controlled rate and
                        ' SCR, so the total is never below runningAHUSpecificMinimumRate.
                        Dim runningTrueSCR As Double = 0
                        Dim runningAHUSpecificMinimumRate As Double = 0
                        Dim runningAHUMax As Double = 0

                        For Each tpdxMember As TPDx2021.sysFATVAVMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxMember.Zone.GUID)
                            If primcv.Item(tpdxMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            Dim zoneMinimumAHURate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            runningAHUSpecificMinimumRate += zoneMinimumAHURate
                            runningAHUMax += myZone.FARmax

                            Dim zoneHCFPS2 As Double = hcv.Item(tpdxMember.Zone.GUID)
                            Dim zoneCCFPS2 As Double = ccv.Item(tpdxMember.Zone.GUID)
                            Dim zoneSCR As Double = NCMEquation12(zoneHCFPS2, zoneCCFPS2)
                            ' For example, zone A with rate 0.05 and SCR 0.20 adds 0.20, and zone
                            ' B with rate 0.10 and SCR 0.04 adds 0.10, for a total of 0.30 against
                            ' a minimum total of 0.15.
                            runningTrueSCR += Max(zoneMinimumAHURate, zoneSCR)
                            ' Each damper spans from the zone's demand-controlled rate up to the
                            ' larger of that rate and the zone SCR. In the example, A gets 0.05 to
                            ' 0.20 and B gets 0.10 to 0.10.
                            tpdxMember.Damper.MinFlowRate = zoneMinimumAHURate
                            tpdxMember.Damper.MaxFlowRate = Max(zoneMinimumAHURate, zoneSCR)
                        Next
                        Dim trueHAHUCoolingFlow As Double = runningAHUMax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(runningAHUMax, runningAHUSpecificMinimumRate)
                        ' The summed SCR stands in for the group SCR as the FPS2 input, with the
                        ' system-level fan SFPs.
                        Dim trueAHUHCFPS As Double = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, trueHAHUCoolingFlow, runningTrueSCR, tpdxSysFATVAV.FreshAirFan.SFP + tpdxSysFATVAV.ExtractFan.SFP, 0)
                        For Each Member As sysFATVAVMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(Member.Zone.GUID)
                            myZone.ActualFPS = trueAHUHCFPS
                            myZone.ActualSCR = 0
                            ' The group field holds the summed per-zone value, so every member
                            ' shows the system total rather than its own share.
                            myZone.ActualGroupSCR = runningTrueSCR
                            ' For FATVAV, the member's terminal fan SFP is included. The plain VAV
                            ' case leaves it out.
                            myZone.ActualSystemSFP = Member.FreshAirFan.SFP + Member.ExtractFan.SFP + Member.TerminalFan.SFP
                            myZone.ActualFARAux = trueHAHUCoolingFlow
                        Next
                        tpdxSysFATVAV.Optimiser.MinFreshAir = runningAHUSpecificMinimumRate
                        ' Because runningTrueSCR is never below the minimum total, these Max calls
                        ' always return runningTrueSCR. They are kept in the same form as the
                        ' other air-handler cases.
                        tpdxSysFATVAV.Optimiser.MaxFreshAir = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                        tpdxSysFATVAV.FreshAirFan.FlowRate = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                        tpdxSysFATVAV.ExtractFan.FlowRate = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                    ' Zone-level ventilation using FPS4. No SCR is calculated, no lookup table is
                    ' read, and cooling is never required.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysMechVent
                        For Each MVMember As TPDx2021.sysMechVentMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(MVMember.Zone.GUID)
                            myZone.bCoolingRequired = False
                            Dim mvMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            ' Both fans get the demand-controlled rate directly. There is no SCR
                            ' for them to be compared with.
                            MVMember.FreshAirFan.FlowRate = mvMaxFlowRate
                            MVMember.ExtractFan.FlowRate = mvMaxFlowRate
                            Dim mvFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, mvMaxFlowRate)
                            ' The SCR argument is 0 and the terminal SFP is 0, so only the
                            ' auxiliary flow and the fresh-air plus extract SFP contribute.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS4, mvFreshAuxFPS, 0, MVMember.FreshAirFan.SFP + MVMember.ExtractFan.SFP, 0)
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = 0
                            myZone.ActualSystemSFP = MVMember.FreshAirFan.SFP + MVMember.ExtractFan.SFP
                            myZone.ActualFARAux = mvFreshAuxFPS
                        Next
                    ' Air-handler case whose group SCR comes only from the system-keyed heating
                    ' table, with cooling fixed at 0. The cooling group table is not read.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysMechVentRecirc
                        Dim tpdxSysMechVentRecirc As TPDx2021.sysMechVentRecirc = CType(tpdxSystem, TPDx2021.sysMechVentRecirc)
                        Dim runningAHUHCFlow As Double = ghv.Item(tpdxSysMechVentRecirc.TPDxGUID)
                        Dim runningAHUCCFlow As Double = 0
                        ' Calculated once, before the member loop, because it depends only on the
                        ' system GUID.
                        Dim runningAHUSCR As Double = NCMEquation12(runningAHUHCFlow, runningAHUCCFlow)
                        Dim runningAHUSpecificMinimumRate As Double = 0
                        Dim runningAHUMax As Double = 0
                        For Each MVRMember As TPDx2021.sysMechVentRecircMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(MVRMember.Zone.GUID)
                            ' Cooling is never required for these zones, and the cooling-flag
                            ' table is not consulted.
                            myZone.bCoolingRequired = False
                            Dim mvRecircMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            runningAHUSpecificMinimumRate += mvRecircMaxFlowRate
                            runningAHUMax += myZone.FARmax
                        Next
                        ' Same totals and proportion step as the CAV air-handler cases.
                        Dim trueAHUFlow As Double = runningAHUMax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(runningAHUMax, runningAHUSpecificMinimumRate)
                        Dim trueAHUFPS2 As Double = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, trueAHUFlow, runningAHUSCR, tpdxSysMechVentRecirc.FreshAirFan.SFP + tpdxSysMechVentRecirc.ExtractFan.SFP, 0)
                        For Each tpdxMember As TPDx2021.sysMechVentRecircMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxMember.Zone.GUID)
                            myZone.ActualFPS = trueAHUFPS2
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = runningAHUSCR
                            myZone.ActualSystemSFP = tpdxMember.FreshAirFan.SFP + tpdxMember.ExtractFan.SFP
                            myZone.ActualFARAux = trueAHUFlow
                        Next
                        tpdxSysMechVentRecirc.Optimiser.MinFreshAir = runningAHUSpecificMinimumRate
                        ' Optimiser maximum and fan flows take the larger of the heating-only
                        ' group SCR and the demand-controlled total.
                        tpdxSysMechVentRecirc.Optimiser.MaxFreshAir = Max(runningAHUSCR, runningAHUSpecificMinimumRate)
                        tpdxSysMechVentRecirc.FreshAirFan.FlowRate = Max(runningAHUSCR, runningAHUSpecificMinimumRate)
                        tpdxSysMechVentRecirc.ExtractFan.FlowRate = Max(runningAHUSCR, runningAHUSpecificMinimumRate)
                    ' Zone-level case identical to the fancoil case in its calculations. Only the
                    ' order of the zone writes differs.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysMixedMode
                        For Each MMMember As TPDx2021.sysMixedModeMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(MMMember.Zone.GUID)
                            Dim MMHFPS2 As Double = hcv.Item(MMMember.Zone.GUID)
                            Dim MMCFPS2 As Double = ccv.Item(MMMember.Zone.GUID)
                            If primcv.Item(MMMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If

                            Dim zoneSCR As Double = NCMEquation12(MMHFPS2, MMCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            Dim MMMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim MMFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, MMMaxFlowRate)
                            ' FPS1 again gets the fresh-air plus extract sum and the separate
                            ' terminal SFP.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS1, MMFreshAuxFPS, zoneSCR, MMMember.FreshAirFan.SFP + MMMember.ExtractFan.SFP, MMMember.TerminalFan.SFP)
                            myZone.ActualSystemSFP = MMMember.FreshAirFan.SFP + MMMember.ExtractFan.SFP + MMMember.TerminalFan.SFP
                            myZone.ActualFARAux = MMFreshAuxFPS
                            MMMember.FreshAirFan.FlowRate = MMMaxFlowRate
                            MMMember.ExtractFan.FlowRate = MMMaxFlowRate
                            ' The terminal fan takes the larger of the demand-controlled rate and
                            ' the zone SCR.
                            If MMMaxFlowRate > zoneSCR Then
                                MMMember.TerminalFan.FlowRate = MMMaxFlowRate
                            Else
                                MMMember.TerminalFan.FlowRate = zoneSCR
                            End If
                        Next
                    ' Natural ventilation zeroes every sized field. The additional-extract values
                    ' set in the first pass are left as they are.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysNatVent
                        For Each NVMember As TPDx2021.sysNatVentMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(NVMember.Zone.GUID)
                            myZone.bCoolingRequired = False
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = 0
                            myZone.ActualFPS = 0
                            myZone.ActualSystemSFP = 0
                            myZone.ActualFARAux = 0
                        Next
                    ' Same procedure as FATVAV: per-zone SCRs are summed, dampers are sized per
                    ' zone, and one FPS2 value is shared. Only the member SFP sum differs.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysVAV
                        Dim tpdxSysVAV As TPDx2021.sysVAV = CType(tpdxSystem, TPDx2021.sysVAV)
                        Dim runningTrueSCR As Double = 0
                        Dim runningAHUSpecificMinimumRate As Double = 0
                        Dim runningAHUMax As Double = 0

                        For Each tpdxMember As TPDx2021.sysVAVMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(tpdxMember.Zone.GUID)
                            If primcv.Item(tpdxMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If
                            Dim zoneMinimumAHURate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            runningAHUSpecificMinimumRate += zoneMinimumAHURate
                            runningAHUMax += myZone.FARmax

                            Dim zoneHCFPS2 As Double = hcv.Item(tpdxMember.Zone.GUID)
                            Dim zoneCCFPS2 As Double = ccv.Item(tpdxMember.Zone.GUID)
                            Dim zoneSCR As Double = NCMEquation12(zoneHCFPS2, zoneCCFPS2)
                            runningTrueSCR += Max(zoneMinimumAHURate, zoneSCR)
                            tpdxMember.Damper.MinFlowRate = zoneMinimumAHURate
                            tpdxMember.Damper.MaxFlowRate = Max(zoneMinimumAHURate, zoneSCR)
                        Next
                        ' Flow is the summed FARmax scaled by the DemandControl factor for the
                        ' summed FARmax and the summed demand-controlled rates.
                        Dim trueHAHUCoolingFlow As Double = runningAHUMax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(runningAHUMax, runningAHUSpecificMinimumRate)
                        Dim trueAHUHCFPS As Double = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS2, trueHAHUCoolingFlow, runningTrueSCR, tpdxSysVAV.FreshAirFan.SFP + tpdxSysVAV.ExtractFan.SFP, 0)
                        For Each Member As sysVAVMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(Member.Zone.GUID)
                            myZone.ActualFPS = trueAHUHCFPS
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = runningTrueSCR
                            ' VAV members record only fresh-air and extract SFP, with no terminal
                            ' fan.
                            myZone.ActualSystemSFP = Member.FreshAirFan.SFP + Member.ExtractFan.SFP
                            myZone.ActualFARAux = trueHAHUCoolingFlow
                        Next
                        tpdxSysVAV.Optimiser.MinFreshAir = runningAHUSpecificMinimumRate
                        tpdxSysVAV.Optimiser.MaxFreshAir = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                        tpdxSysVAV.FreshAirFan.FlowRate = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                        tpdxSysVAV.ExtractFan.FlowRate = Max(runningTrueSCR, runningAHUSpecificMinimumRate)
                    ' Zone-level case where the zone SCR is kept but fan power density, system SFP
                    ' and auxiliary flow are all 0. Only the fresh-air and terminal flow rates go
                    ' back to the model.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysVRF
                        For Each VRFMember As TPDx2021.sysVRFMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(VRFMember.Zone.GUID)

                            Dim VRFHFPS2 As Double = hcv.Item(VRFMember.Zone.GUID)
                            Dim VRFCFPS2 As Double = ccv.Item(VRFMember.Zone.GUID)
                            If primcv.Item(VRFMember.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If

                            Dim zoneSCR As Double = NCMEquation12(VRFHFPS2, VRFCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            myZone.ActualFPS = 0
                            myZone.ActualSystemSFP = 0
                            myZone.ActualFARAux = 0

                            Dim VRFMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            ' VRF members hold the fresh-air rate as a direct property instead of
                            ' on a fan object.
                            VRFMember.FreshAirFlowRate = VRFMaxFlowRate
                            ' Terminal flow is the larger of the demand-controlled rate and the
                            ' zone SCR. For example, 0.04 and 0.18 give 0.18.
                            If VRFMaxFlowRate > zoneSCR Then
                                VRFMember.TerminalFlowRate = VRFMaxFlowRate
                            Else
                                VRFMember.TerminalFlowRate = zoneSCR
                            End If

                        Next
                    ' Combines the VRF terminal sizing with the mechanical-ventilation fan power.
                    ' FPS4 gets 0 for the SCR, yet the zone SCR still sets the terminal flow.
                    Case Is = TPDx2021.tpdxEnums.SystemType.sysVRFMechVent
                        For Each VRFMVMEMBER As TPDx2021.sysVRFMechVentMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(VRFMVMEMBER.Zone.GUID)
                            Dim VRFMVHFPS2 As Double = hcv.Item(VRFMVMEMBER.Zone.GUID)
                            Dim VRFMVCFPS2 As Double = ccv.Item(VRFMVMEMBER.Zone.GUID)
                            If primcv.Item(VRFMVMEMBER.Zone.GUID) > 0 Then
                                myZone.bCoolingRequired = True
                            Else
                                myZone.bCoolingRequired = False
                            End If

                            Dim zoneSCR As Double = NCMEquation12(VRFMVHFPS2, VRFMVCFPS2)
                            myZone.ActualSCR = zoneSCR
                            myZone.ActualGroupSCR = 0
                            Dim VRFMVMaxFlowRate As Double = tpdxRegsSys.DemandControl.CalculateDemandControlFreshAirRate(myZone.FARmax, myZone.FARmin)
                            Dim VRFMVFreshAuxFPS As Double = myZone.FARmax * tpdxRegsSys.DemandControl.ProportionOfMaxFanPower(myZone.FARmax, VRFMVMaxFlowRate)
                            ' The fan power density comes only from the auxiliary flow and the
                            ' fresh-air plus extract SFP. The SCR stored on the zone does not
                            ' enter it.
                            myZone.ActualFPS = SBEMFanPowerDensity.CalculateFanPowerDensity(FPSEquation.FPS4, VRFMVFreshAuxFPS, 0, VRFMVMEMBER.FreshAirFan.SFP + VRFMVMEMBER.ExtractFan.SFP, 0)
                            myZone.ActualSystemSFP = VRFMVMEMBER.FreshAirFan.SFP + VRFMVMEMBER.ExtractFan.SFP
                            myZone.ActualFARAux = VRFMVFreshAuxFPS
                            VRFMVMEMBER.FreshAirFan.FlowRate = VRFMVMaxFlowRate
                            VRFMVMEMBER.ExtractFan.FlowRate = VRFMVMaxFlowRate
                            ' Terminal flow takes the larger of the two rates, and the fresh-air
                            ' and extract fans keep the demand-controlled rate.
                            If VRFMVMaxFlowRate > zoneSCR Then
                                VRFMVMEMBER.TerminalFlowRate = VRFMVMaxFlowRate
                            Else
                                VRFMVMEMBER.TerminalFlowRate = zoneSCR
                            End If
                        Next
                    ' Members are cast to sysOccupiedUnheatedMember, and every sized zone field is
                    ' set to 0. The additional-extract values from the first pass remain.
                    Case Is = TPDx2021.tpdxEnums.SystemType.UnoccupiedUnheated
                        For Each UUMember As TPDx2021.sysOccupiedUnheatedMember In tpdxSystem.Members
                            Dim myZone As Zone = Me.GetZoneByGUID(UUMember.Zone.GUID)
                            myZone.bCoolingRequired = False
                            myZone.ActualFPS = 0
                            myZone.ActualSCR = 0
                            myZone.ActualGroupSCR = 0
                            myZone.ActualSystemSFP = 0
                            myZone.ActualFARAux = 0

                        Next
                End Select

            End If
        Next

        'plant circuit correction section
        For Each plantCircuit In tpdxModel.Plantroom.Circuits
            ' Checked once per circuit. Cancelling here leaves all zone sizing in place and only
            ' some circuits' setpoints changed.
            If bgw IsNot Nothing Then
                If bgw.CancellationPending = True Then
                    Exit Sub
                End If
            End If
            ' Nothing entries in the circuit collection are skipped.
            If plantCircuit IsNot Nothing Then
                ' Only the circuit types listed here are changed. Every other type keeps its
                ' setpoints because there is no Case Else.
                Select Case plantCircuit.Type
                    Case Is = TPDx2021.tpdxEnums.CircuitType.H_OneBoiler
                        Dim tpdxBoiler As TPDx2021.hcircOneBoiler = CType(plantCircuit, TPDx2021.hcircOneBoiler)
                        ' Every listed circuit gets the same fixed value of 71 on its boiler.
                        tpdxBoiler.Boiler.Setpoint = 71
                    Case Is = TPDx2021.tpdxEnums.CircuitType.HD_BoilerTank
                        Dim tpdxBTank As TPDx2021.hdcircBoilerTank = CType(plantCircuit, TPDx2021.hdcircBoilerTank)
                        ' The tank circuit's HeatingCircuit must be an hcircOneBoiler. Any other
                        ' type raises InvalidCastException during the cast.
                        Dim tpdxBtHcirc As TPDx2021.hcircOneBoiler = CType(tpdxBTank.HeatingCircuit, TPDx2021.hcircOneBoiler)
                        tpdxBtHcirc.Boiler.Setpoint = 71
                    Case Is = TPDx2021.tpdxEnums.CircuitType.HD_BoilerTankSHW
                        Dim tpdxBTankSHW As TPDx2021.hdcircBoiler1TankSHW = CType(plantCircuit, TPDx2021.hdcircBoiler1TankSHW)
                        Dim tpdxBtHcirc As TPDx2021.hcircOneBoiler = CType(tpdxBTankSHW.HeatingCircuit, TPDx2021.hcircOneBoiler)
                        tpdxBtHcirc.Boiler.Setpoint = 71
                    Case Is = TPDx2021.tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        ' The two-tank variant uses the same one-boiler cast as the single-tank
                        ' cases above.
                        Dim tpdxBTankSHW As TPDx2021.hdcircBoiler2TankSHW = CType(plantCircuit, TPDx2021.hdcircBoiler2TankSHW)
                        Dim tpdxBtHcirc As TPDx2021.hcircOneBoiler = CType(tpdxBTankSHW.HeatingCircuit, TPDx2021.hcircOneBoiler)
                        tpdxBtHcirc.Boiler.Setpoint = 71
                    Case Is = TPDx2021.tpdxEnums.CircuitType.HD_BoilerCHP
                        Dim tpdxBCHP As TPDx2021.hdcircBoilerCHP = CType(plantCircuit, TPDx2021.hdcircBoilerCHP)

                        ' No cast is needed here; the heating circuit's boiler and heat exchanger
                        ' are reached directly.
                        tpdxBCHP.HeatingCircuit.Boiler.Setpoint = 71
                        ' The heat exchanger setpoint is given as the text "71", while the boiler
                        ' setpoint above is the number 71.
                        tpdxBCHP.HeatingCircuit.HeatExchanger.Setpoint = "71"
                    Case Is = TPDx2021.tpdxEnums.CircuitType.HD_BoilerCHPTank
                        Dim tpdxBCHPTank As TPDx2021.hdcircBoilerCHPTank = CType(plantCircuit, TPDx2021.hdcircBoilerCHPTank)
                        tpdxBCHPTank.HeatingCircuit.Boiler.Setpoint = 71
                        tpdxBCHPTank.HeatingCircuit.HeatExchanger.Setpoint = "71"
                    Case Is = TPDx2021.tpdxEnums.CircuitType.trigenCHPPortAbs
                        Dim tpdxTriCHPPortAbs As TPDx2021.trigenCHPAbs = CType(plantCircuit, TPDx2021.trigenCHPAbs)
                        ' The trigeneration circuit's HeatingCircuit is cast to hcircBoilerCHPPort
                        ' for each of the two writes. Another type raises InvalidCastException.
                        CType(tpdxTriCHPPortAbs.HeatingCircuit, TPDx2021.hcircBoilerCHPPort).Boiler.Setpoint = 71
                        CType(tpdxTriCHPPortAbs.HeatingCircuit, TPDx2021.hcircBoilerCHPPort).HeatExchanger.Setpoint = "71"
                End Select
            End If
        Next
    End Sub


End Class
