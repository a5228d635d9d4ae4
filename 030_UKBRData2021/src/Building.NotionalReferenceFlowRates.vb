' Sets notional and reference fan parameters on a TPDx model's HVAC system members and on the
' matching project zones, then fixes boiler setpoints in the model's plantroom circuits.
' SizeFlowRatesNotional and SizeFlowRatesReference work the same way. Each builds per-zone design
' dictionaries from the model, then makes two passes per system: first the additional extract of
' every member, then rules chosen by system type. Zones are matched by GUID through GetZoneByGUID,
' and TPDxSource supplies the source system type for each zone. Both methods check the
' BackgroundWorker for cancellation and return early, leaving whatever was already written in
' place.
Imports System.ComponentModel
Imports TPDx2021

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Notional values come from a country-specific INotionalBuilding. The design dictionaries are
    ''' keyed by zone GUID and read with the indexer, so a mechanical zone missing from hhDict (or,
    ''' for fan-coil and mixed-mode zones, from hcDict) raises a KeyNotFoundException. Only the
    ''' sysExtractOnly case uses runData, through sourceRun.
    ''' </summary>
    Private Sub SizeFlowRatesNotional(ByVal tpdxModel As TPDx2021.Model, Optional ByVal bgw As BackgroundWorker = Nothing, Optional ByVal runData As Run = Nothing)

        Dim dictionaryObj As New DictionaryGenObj

        ' The dictionaries are built before any edits below, so they are read from the model as it
        ' was passed in.
        dictionaryObj.GenerateDictionaries(tpdxModel, bgw)

        ' AuxiliaryCalc and DemandControl on this object supply every notional SFP, fan power
        ' density and demand-controlled rate used in this method.
        Dim notionalBuilding As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Country)


        ' Dictionary generation comes first, so a cancellation here returns before the model or
        ' any zone is changed.
        If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub

        ' hhDict gives NAmax for each mechanical type, and hcDict gives NAmin for fan-coil and
        ' mixed-mode systems; the other two dictionaries are fetched but not read in this method.
        Dim hhDict As Dictionary(Of String, Double) = dictionaryObj.GetPSHDict       'psHeatDesign
        Dim hcDict As Dictionary(Of String, Double) = dictionaryObj.GetPSCDict       'psCoolDesign
        Dim hdhDict As Dictionary(Of String, Double) = dictionaryObj.GetPGHDict      ' pgHeatDesign
        Dim hdcDict As Dictionary(Of String, Double) = dictionaryObj.GetPGCDict      ' pgCoolDesign

        'If there is no run data input, default to .CurrentRun
        Dim sourceRun As Run = Project.CurrentRun
        ' The type test is exact, so runData is used only when its runtime type is Run itself; a
        ' derived type or Nothing falls back to Project.CurrentRun.
        If runData IsNot Nothing Then
            If runData.[GetType] Is GetType(Run) Then
                'find tpdx template file in runData.ActualFileSet.tpdxTemplate and populate flow rates from here
                sourceRun = runData
            End If
        End If

        'Loop through systems
        For Each sys As HVACSystem In tpdxModel.Systems

            ' Cancellation is checked once per system, so systems already processed keep their new
            ' values.
            If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub

            If sys IsNot Nothing Then

                ' We dont need to find the default values at this point
                Dim thisReferenceSystem As BRUKL_System = DirectCast(sys.RegsObject, BRUKL_System)

                ' This pass runs for every member whatever the system type, including types that
                ' later fall to Case Else. Writing zeros when there is no additional extract means
                ' a zone never keeps extract values from an earlier call.
                For Each sysMember As HVACSystemMember In sys.Members
                    Dim thisZone As Zone = GetZoneByGUID(sysMember.Zone.GUID)
                    'Fix FPS
                    If sysMember.HasAdditionalExtract Then      'The returned std values are not re-assigned to the new tpdx object. The specification is that the values will be the same.
                        ' A remote extract fan maps to ExtractFanType.Remote and any other to
                        ' FanAndDuct.
                        Dim extractFanType As TPDx2021.tpdxEnums.ExtractFanType = GetExtractFanTypeFromBoolean(sysMember.AdditionalExtract.HasRemoteExtractFan)
                        ' Only the SFP is replaced on the TPDx member; the input flow rate is kept
                        ' and combined with the new SFP to give the zone's extract fan power
                        ' density.
                        sysMember.AdditionalExtract.SFP = notionalBuilding.AuxiliaryCalc.GetNotionalExtractFanSFP(extractFanType)

                        thisZone.NotionalAdditionalExtractFPS = SBEMFanPowerDensity.CalculateExtractOnlyFanPowerDensity(sysMember.AdditionalExtract.FlowRate, sysMember.AdditionalExtract.SFP)
                        thisZone.NotionalAdditionalExtractSFP = sysMember.AdditionalExtract.SFP
                        thisZone.NotionalAdditionalExtractFlowRate = sysMember.AdditionalExtract.FlowRate
                    Else
                        thisZone.NotionalAdditionalExtractFPS = 0
                        thisZone.NotionalAdditionalExtractSFP = 0
                        thisZone.NotionalAdditionalExtractFlowRate = 0
                    End If
                Next

                ' Loop in the rules to be followed:
                Select Case sys.Type
                    ' Unheated-occupied and naturally ventilated zones get zero notional fan
                    ' values, and their TPDx members are left as input.
                    Case TPDx2021.tpdxEnums.SystemType.sysOccupiedAndUnheated
                        For Each sysMember_ As sysOccupiedUnheatedMember In sys.Members
                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            thisZone.NotionalFPS = 0
                            thisZone.NotionalSystemSFP = 0
                            thisZone.NotionalFARAux = 0
                            thisZone.NotionalSCR = 0
                        Next
                    Case TPDx2021.tpdxEnums.SystemType.sysNatVent
                        For Each sysMember_ As sysNatVentMember In sys.Members
                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            thisZone.NotionalFPS = 0
                            thisZone.NotionalSystemSFP = 0
                            thisZone.NotionalFARAux = 0
                            thisZone.NotionalSCR = 0
                        Next
                    Case TPDx2021.tpdxEnums.SystemType.sysMechVent
                        For Each sysMember_ As sysMechVentMember In sys.Members
                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            ' The HEPA flag selects the central SFP and fan power density
                            ' variants; an activity lookup that yields Nothing counts as no HEPA
                            ' filter.
                            Dim hasHEPAFilter As Boolean = CheckIfActivityHasHEPAFilter(Project.ActivityLookupv2021(thisZone.ActivityID))
                            ' Simple systems consider only Heating Design DB
                            Dim NAmax As Double = hhDict(sysMember_.Zone.GUID)
                            Dim NAmin As Double = 0
                            ' DCFA is the demand-controlled fresh-air rate from the zone's FARmax
                            ' and FARmin. DCFan scales FARmax by the proportion of maximum fan
                            ' power at that rate and becomes the zone's FARAux. Supply and extract
                            ' are then both set to DCFA, so they balance.
                            Dim DCFA As Double = notionalBuilding.DemandControl.CalculateDemandControlFreshAirRate(thisZone.FARmax, thisZone.FARmin)
                            Dim DCFan As Double = thisZone.FARmax * notionalBuilding.DemandControl.ProportionOfMaxFanPower(thisZone.FARmax, DCFA)
                            sysMember_.FreshAirFan.FlowRate = DCFA
                            sysMember_.ExtractFan.FlowRate = DCFA

                            'check for whether there is heating
                            Dim hasHeating As Boolean = False
                            ' Heating is judged from the zone's system in TPDxSource, not from
                            ' sys. A sysMechVent counts as heated only if FreshAirIsHeated is set,
                            ' a HeatedMechanicalVentilationSystem always counts, and every other
                            ' source type counts as unheated.
                            Dim sourceZone As TPDx2021.Zone = TPDxSource.ZoneByGUID(sysMember_.Zone.GUID)
                            Select Case sourceZone.System.Type
                                Case tpdxEnums.SystemType.sysMechVent
                                    Dim mechSys = DirectCast(sourceZone.System, TPDx2021.sysMechVent)
                                    hasHeating = mechSys.FreshAirIsHeated
                                Case tpdxEnums.SystemType.HeatedMechanicalVentilationSystem
                                    hasHeating = True
                            End Select
                            If hasHeating Then

                                'A5.4.5.2    Heated and cooled mechanical ventilation

                                Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)
                                Dim notionalTerminalSFP = notionalBuilding.AuxiliaryCalc.NotionalTerminalSFP
                                ' The extract fan is fixed at 0.8 and the fresh-air fan takes the
                                ' rest, so the two add up to the notional central SFP. For
                                ' example, a central SFP of 1.8 gives the fresh-air fan 1.0.
                                sysMember_.ExtractFan.SFP = 0.8
                                sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP

                                Dim NCR = NCMEquation12(NAmax, NAmin)

                                ' The terminal SFP is added only to the zone's system SFP. No
                                ' terminal fan value is written to this member.
                                thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityHeatCoolVentSystems(DCFan, NCR, hasHEPAFilter)
                                thisZone.NotionalSystemSFP = notionalUnitSFP + notionalTerminalSFP
                                thisZone.NotionalFARAux = DCFan
                                thisZone.NotionalSCR = NCR
                            Else
                                ' For these systems the supply fan and the additional extract fan use one fan ---Section 5.4.5.8, Table 14 "Supply and Extract"
                                Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalNoHeatCoolVentSystemCentralSFP(hasHEPAFilter)

                                ' Unheated mechanical ventilation uses a 0.4 extract share of the
                                ' no-heat/cool central SFP; a central SFP of 1.1 would leave 0.7
                                ' for the fresh-air fan. No NCR is computed, so the zone's SCR is
                                ' 0.
                                sysMember_.ExtractFan.SFP = 0.4
                                sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP

                                thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityNoHeatCoolVentSystem(DCFan, hasHEPAFilter)
                                thisZone.NotionalSystemSFP = notionalUnitSFP
                                thisZone.NotionalFARAux = DCFan
                                thisZone.NotionalSCR = 0
                            End If

                        Next
                    Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly

                        For Each sysMember_ As sysExtractOnlyMember In sys.Members

                            ' The extract flow rate is copied from the member with the same zone
                            ' GUID in the source run's TPDx template. If that lookup yields
                            ' Nothing, reading ExtractFan on the next use throws. If the template
                            ' member is not an extract-only member, the cast throws.
                            Dim sysExtractOnly_ As sysExtractOnlyMember = DirectCast(sourceRun.ActualFileSet.TPDxTemplate.ZoneByGUID(sysMember_.Zone.GUID).System.FindMemberByGUID(sysMember_.Zone.GUID), sysExtractOnlyMember)

                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)

                            Dim PSh = hhDict(sysMember_.Zone.GUID)


                            sysMember_.ExtractFan.FlowRate = sysExtractOnly_.ExtractFan.FlowRate
                            ' The fan type comes from the template member's remote flag. The same
                            ' type drives the member SFP, the zone fan power density and the zone
                            ' system SFP.
                            Dim thisExtractFanType = GetExtractFanTypeFromBoolean(sysExtractOnly_.ExtractFan.HasRemoteExtractFan)
                            sysMember_.ExtractFan.SFP = notionalBuilding.AuxiliaryCalc.GetNotionalExtractFanSFP(thisExtractFanType)

                            thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalExtractFanFanPowerDensity(thisExtractFanType, sysMember_.ExtractFan.FlowRate)
                            thisZone.NotionalSystemSFP = notionalBuilding.AuxiliaryCalc.GetNotionalExtractFanSFP(thisExtractFanType)
                            ' For extract-only zones the auxiliary air rate is the extract flow
                            ' itself, and there is no supply ratio.
                            thisZone.NotionalFARAux = sysMember_.ExtractFan.FlowRate
                            thisZone.NotionalSCR = 0
                        Next
                    ' Fan coils use both the heating (NAmax) and the cooling (NAmin) design
                    ' values, and the sub-type is read from the zone's system in TPDxSource.
                    Case TPDx2021.tpdxEnums.SystemType.sysFancoil
                        For Each sysMember_ As sysFancoilMember In sys.Members

                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            Dim hasHEPAFilter As Boolean = CheckIfActivityHasHEPAFilter(Project.ActivityLookupv2021(thisZone.ActivityID))
                            Dim NAmax As Double = hhDict(sysMember_.Zone.GUID)
                            Dim NAmin As Double = hcDict(sysMember_.Zone.GUID)
                            Dim DCFA As Double = notionalBuilding.DemandControl.CalculateDemandControlFreshAirRate(thisZone.FARmax, thisZone.FARmin)
                            Dim DCFan As Double = thisZone.FARmax * notionalBuilding.DemandControl.ProportionOfMaxFanPower(thisZone.FARmax, DCFA)
                            'Calculate fan powers 
                            Dim NCR = NCMEquation12(NAmax, NAmin)

                            Select Case TPDxSource.ZoneByGUID(sysMember_.Zone.GUID).System.Type
                                ' A four-pipe VRF heat/cool fan coil gets every fan SFP and both
                                ' heat-exchanger efficiencies zeroed, and zero zone values. Its
                                ' flow rates are still set after the End Select.
                                Case TPDx2021.tpdxEnums.SystemType.FanCoil4PipeSystem_VRFHeatCool

                                    '5.4.5.6 Four-pipe Fan Coil Unit

                                    'Fan coil unit (primary air system outside air heating or cooling by a variable refrigerant volume unit serving four-pipe fan coil units only)

                                    sysMember_.FreshAirFan.SFP = 0
                                    sysMember_.TerminalFan.SFP = 0
                                    sysMember_.ExtractFan.SFP = 0
                                    sysMember_.Exchanger.SensibleEfficiency = 0
                                    sysMember_.Exchanger.LatentEfficiency = 0

                                    thisZone.NotionalFPS = 0
                                    thisZone.NotionalSystemSFP = 0
                                    thisZone.NotionalFARAux = 0
                                    thisZone.NotionalSCR = 0
                                ' A VRF heat-pump fan coil uses the VRF fan power density, and its
                                ' system SFP leaves out any terminal fan; the terminal SFP on the
                                ' member is not changed.
                                Case TPDx2021.tpdxEnums.SystemType.FanCoil4PipeSystem_VRFHeatPump

                                    Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)
                                    sysMember_.ExtractFan.SFP = 0.8
                                    sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP

                                    thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityVRFHeatCoolVentSystems(DCFan, NCR, hasHEPAFilter)
                                    thisZone.NotionalSystemSFP = notionalUnitSFP
                                    thisZone.NotionalFARAux = DCFan
                                    thisZone.NotionalSCR = NCR
                                ' Any other fan-coil source type gets a terminal fan SFP, and that
                                ' SFP is counted in the zone's system SFP.
                                Case Else

                                    Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)
                                    sysMember_.ExtractFan.SFP = 0.8
                                    sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP
                                    sysMember_.TerminalFan.SFP = notionalBuilding.AuxiliaryCalc.NotionalTerminalSFP

                                    thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityHeatCoolVentSystems(DCFan, NCR, hasHEPAFilter)
                                    thisZone.NotionalSystemSFP = notionalUnitSFP + sysMember_.TerminalFan.SFP
                                    thisZone.NotionalFARAux = DCFan
                                    thisZone.NotionalSCR = NCR

                            End Select

                            ' These flow rates apply to every fan-coil sub-type above, including
                            ' the zeroed VRF heat/cool case. The terminal fan flow takes the NCR
                            ' value.
                            sysMember_.FreshAirFan.FlowRate = DCFA
                            sysMember_.ExtractFan.FlowRate = DCFA
                            sysMember_.TerminalFan.FlowRate = NCR

                        Next

                    ' Heating-only fan coils follow the generic fan-coil rules except that NAmin
                    ' is 0, so no cooling design value is read.
                    Case TPDx2021.tpdxEnums.SystemType.sysFancoilHeatingOnly
                        For Each sysMember_ As sysFancoilHeatingOnlyMember In sys.Members

                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            Dim hasHEPAFilter As Boolean = CheckIfActivityHasHEPAFilter(Project.ActivityLookupv2021(thisZone.ActivityID))
                            Dim NAmax As Double = hhDict(sysMember_.Zone.GUID)
                            Dim NAmin As Double = 0
                            Dim DCFA As Double = notionalBuilding.DemandControl.CalculateDemandControlFreshAirRate(thisZone.FARmax, thisZone.FARmin)
                            Dim DCFan As Double = thisZone.FARmax * notionalBuilding.DemandControl.ProportionOfMaxFanPower(thisZone.FARmax, DCFA)

                            'Section 5.4.5.4    Heating only mechanical ventilation

                            Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)
                            sysMember_.ExtractFan.SFP = 0.8
                            sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP
                            sysMember_.TerminalFan.SFP = notionalBuilding.AuxiliaryCalc.NotionalTerminalSFP

                            Dim NCR = NCMEquation12(NAmax, NAmin) 'Assume NAmin = 0

                            thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityHeatCoolVentSystems(DCFan, NCR, hasHEPAFilter)
                            thisZone.NotionalSystemSFP = notionalUnitSFP + sysMember_.TerminalFan.SFP
                            thisZone.NotionalFARAux = DCFan
                            thisZone.NotionalSCR = NCR

                            sysMember_.FreshAirFan.FlowRate = DCFA
                            sysMember_.ExtractFan.FlowRate = DCFA
                            sysMember_.TerminalFan.FlowRate = NCR
                        Next

                    ' Mixed-mode members follow the generic fan-coil rules, with NAmin taken from
                    ' the cooling design dictionary.
                    Case TPDx2021.tpdxEnums.SystemType.sysMixedMode
                        For Each sysMember_ As sysMixedModeMember In sys.Members
                            Dim thisZone As Zone = GetZoneByGUID(sysMember_.Zone.GUID)
                            Dim hasHEPAFilter As Boolean = CheckIfActivityHasHEPAFilter(Project.ActivityLookupv2021(thisZone.ActivityID))
                            Dim NAmax As Double = hhDict(sysMember_.Zone.GUID)
                            Dim NAmin As Double = hcDict(sysMember_.Zone.GUID)
                            Dim DCFA As Double = notionalBuilding.DemandControl.CalculateDemandControlFreshAirRate(thisZone.FARmax, thisZone.FARmin)
                            Dim DCFan As Double = thisZone.FARmax * notionalBuilding.DemandControl.ProportionOfMaxFanPower(thisZone.FARmax, DCFA)

                            Dim notionalUnitSFP = notionalBuilding.AuxiliaryCalc.NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)
                            sysMember_.ExtractFan.SFP = 0.8
                            sysMember_.FreshAirFan.SFP = notionalUnitSFP - sysMember_.ExtractFan.SFP
                            sysMember_.TerminalFan.SFP = notionalBuilding.AuxiliaryCalc.NotionalTerminalSFP

                            Dim NCR = NCMEquation12(NAmax, NAmin)

                            thisZone.NotionalFPS = notionalBuilding.AuxiliaryCalc.GetNotionalFanPowerDensityHeatCoolVentSystems(DCFan, NCR, hasHEPAFilter)
                            thisZone.NotionalSystemSFP = notionalUnitSFP + sysMember_.TerminalFan.SFP
                            thisZone.NotionalFARAux = DCFan
                            thisZone.NotionalSCR = NCR

                            sysMember_.FreshAirFan.FlowRate = DCFA
                            sysMember_.ExtractFan.FlowRate = DCFA
                            sysMember_.TerminalFan.FlowRate = NCR
                        Next

                    ' Other system types keep their input values; only the additional-extract pass
                    ' above has changed them.
                    Case Else
                        'Leave values as per input

                End Select

            End If

        Next

        ' For each listed circuit type, the boiler setpoint is set to 71, and for the CHP types
        ' the heat-exchanger setpoint as well. For tank circuits the nested HeatingCircuit is cast
        ' to hcircOneBoiler first, and that cast throws if it holds another class. Circuit types
        ' not listed are left unchanged.
        For Each circuit In tpdxModel.Plantroom.Circuits
            If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub
            If circuit IsNot Nothing Then

                Select Case circuit.Type
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        Dim thisCircuit = DirectCast(circuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerTank
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoilerTank).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoiler1TankSHW).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoiler2TankSHW).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerCHP
                        Dim thisCircuit = DirectCast(circuit, hdcircBoilerCHP)
                        thisCircuit.HeatingCircuit.Boiler.Setpoint = 71
                        thisCircuit.HeatingCircuit.HeatExchanger.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerCHPTank
                        Dim thisCircuit = DirectCast(circuit, hdcircBoilerCHPTank)
                        thisCircuit.HeatingCircuit.Boiler.Setpoint = 71
                        thisCircuit.HeatingCircuit.HeatExchanger.Setpoint = 71
                    Case tpdxEnums.CircuitType.HDC_CHP
                        Dim thisCircuit = DirectCast(circuit, trigenCHPAbs)
                        Dim thisHeatingCircuit = DirectCast(thisCircuit.HeatingCircuit, hcircBoilerCHPPort)
                        thisHeatingCircuit.Boiler.Setpoint = 71
                        thisHeatingCircuit.HeatExchanger.Setpoint = 71

                End Select

            End If

        Next

    End Sub

    ''' <summary>
    ''' True maps to Remote and False to FanAndDuct; both methods use this for additional extract
    ''' and extract-only fans.
    ''' </summary>
    Private Shared Function GetExtractFanTypeFromBoolean(hasRemoteExtractFan As Boolean) As TPDx2021.tpdxEnums.ExtractFanType
        If hasRemoteExtractFan Then
            Return TPDx2021.tpdxEnums.ExtractFanType.Remote
        Else
            Return TPDx2021.tpdxEnums.ExtractFanType.FanAndDuct
        End If

    End Function

    ''' <summary>
    ''' Returns False when no activity data is given; otherwise returns the activity's isHEPADef
    ''' flag.
    ''' </summary>
    Private Shared Function CheckIfActivityHasHEPAFilter(actData As HelperClasses.ActivityData) As Boolean

        Dim hasHepaFilter As Boolean = False

        If actData IsNot Nothing Then
            hasHepaFilter = actData.isHEPADef
        End If
        Return hasHepaFilter
    End Function


    ''' <summary>
    ''' Applies the same two-pass scheme with values from ReferenceAuxiliary, which takes no
    ''' country. Only fan-coil and unheated-occupied systems get type-specific rules here, and there
    ''' is no run argument.
    ''' </summary>
    Private Sub SizeFlowRatesReference(ByVal tpdxModel As TPDx2021.Model, Optional ByVal bgw As BackgroundWorker = Nothing)
        Dim dictionaryObj As New DictionaryGenObj

        dictionaryObj.GenerateDictionaries(tpdxModel, bgw)

        ' A cancellation here returns before any system or zone is changed.
        If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub

        Dim hhDict As Dictionary(Of String, Double) = dictionaryObj.GetPSHDict
        Dim hcDict As Dictionary(Of String, Double) = dictionaryObj.GetPSCDict
        Dim hdhDict As Dictionary(Of String, Double) = dictionaryObj.GetPGHDict      ' pgHeatDesign
        Dim hdcDict As Dictionary(Of String, Double) = dictionaryObj.GetPGCDict      ' pgCoolDesign

        'Loop through systems
        For Each sys As HVACSystem In tpdxModel.Systems

            If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub

            If sys IsNot Nothing Then

                ' Same additional-extract pass as the notional method, writing the zone's
                ' Reference* extract fields instead.
                For Each sysMember As HVACSystemMember In sys.Members
                    Dim thisZone As Zone = GetZoneByGUID(sysMember.Zone.GUID)

                    'Fix FPS
                    If sysMember.HasAdditionalExtract Then
                        Dim extractFanType = GetExtractFanTypeFromBoolean(sysMember.AdditionalExtract.HasRemoteExtractFan)
                        sysMember.AdditionalExtract.SFP = ReferenceAuxiliary.GetReferenceExtractFanSFP(extractFanType)

                        thisZone.ReferenceAdditionalExtractFPS = SBEMFanPowerDensity.CalculateExtractOnlyFanPowerDensity(sysMember.AdditionalExtract.FlowRate, sysMember.AdditionalExtract.SFP)
                        thisZone.ReferenceAdditionalExtractSFP = sysMember.AdditionalExtract.SFP
                        thisZone.ReferenceAdditionalExtractFlowRate = sysMember.AdditionalExtract.FlowRate
                    Else
                        thisZone.ReferenceAdditionalExtractFPS = 0
                        thisZone.ReferenceAdditionalExtractSFP = 0
                        thisZone.ReferenceAdditionalExtractFlowRate = 0
                    End If
                Next

                Select Case sys.Type
                    Case TPDx2021.tpdxEnums.SystemType.sysFancoil
                        For Each sysFancoilMember As sysFancoilMember In sys.Members
                            Dim thisZone_ As Zone = GetZoneByGUID(sysFancoilMember.Zone.GUID)
                            Dim NAmax As Double
                            Dim NAmin As Double
                            ' A zone missing from either design dictionary is reported by name in
                            ' a new exception rather than as a key lookup failure.
                            Try
                                NAmax = hhDict(sysFancoilMember.Zone.GUID)
                                NAmin = hcDict(sysFancoilMember.Zone.GUID)
                            Catch ex As Exception
                                Throw New Exception("No results found for """ & thisZone_.Name & """ in Reference building.")
                            End Try
                            ' NCR here uses both the heating and the cooling design values, as in
                            ' the notional fan-coil case.
                            Dim NCR As Double = NCMEquation12(NAmax, NAmin)

                            ' The reference fan values default to zero and are replaced only when
                            ' the zone's source system is extract-only.
                            thisZone_.ReferenceFPS = 0
                            thisZone_.ReferenceSystemSFP = 0
                            thisZone_.ReferenceFARAux = 0

                            Dim sourceSystem As HVACSystem = TPDxSource.ZoneByGUID(sysFancoilMember.Zone.GUID).System
                            Select Case sourceSystem.Type
                                Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly
                                    ' The source member is found by zone GUID inside the source
                                    ' extract-only system. Its extract flow and reference extract
                                    ' SFP give the zone fan power density, and that flow also
                                    ' becomes FARAux.
                                    Dim sysExtractOnlyMember As sysExtractOnlyMember = DirectCast(DirectCast(sourceSystem, sysExtractOnly).FindMemberByGUID(sysFancoilMember.Zone.GUID), sysExtractOnlyMember)
                                    Dim totalSupplyFlow As Double = sysExtractOnlyMember.ExtractFan.FlowRate
                                    Dim thisExtractFanSfp As Double = ReferenceAuxiliary.GetReferenceExtractFanSFP(GetExtractFanTypeFromBoolean(sysExtractOnlyMember.ExtractFan.HasRemoteExtractFan))

                                    thisZone_.ReferenceFPS = SBEMFanPowerDensity.CalculateExtractOnlyFanPowerDensity(totalSupplyFlow, thisExtractFanSfp)
                                    thisZone_.ReferenceFARAux = totalSupplyFlow
                                    thisZone_.ReferenceSystemSFP = thisExtractFanSfp
                            End Select

                            ' Reference fan-coil flows use FARmax directly, with no
                            ' demand-controlled reduction, while the terminal fan flow takes NCR.
                            sysFancoilMember.FreshAirFan.FlowRate = thisZone_.FARmax
                            sysFancoilMember.ExtractFan.FlowRate = thisZone_.FARmax
                            sysFancoilMember.TerminalFan.FlowRate = NCR
                        Next

                    ' For unheated-occupied systems only ReferenceFPS is zeroed; the other
                    ' reference zone fields keep their values.
                    Case TPDx2021.tpdxEnums.SystemType.sysOccupiedAndUnheated

                        For Each sysOccupiedUnheatedMember As sysOccupiedUnheatedMember In sys.Members
                            GetZoneByGUID(sysOccupiedUnheatedMember.Zone.GUID).ReferenceFPS = 0
                        Next

                End Select

            End If

        Next


        ' Same boiler and CHP heat-exchanger setpoint of 71 as in the notional method, with
        ' cancellation checked before each circuit.
        For Each circuit In tpdxModel.Plantroom.Circuits
            If bgw IsNot Nothing Then If bgw.CancellationPending Then Exit Sub
            If circuit IsNot Nothing Then

                Select Case circuit.Type
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        Dim thisCircuit = DirectCast(circuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerTank
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoilerTank).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoiler1TankSHW).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        Dim thisCircuit = DirectCast(DirectCast(circuit, hdcircBoiler2TankSHW).HeatingCircuit, hcircOneBoiler)
                        thisCircuit.Boiler.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerCHP
                        Dim thisCircuit = DirectCast(circuit, hdcircBoilerCHP)
                        thisCircuit.HeatingCircuit.Boiler.Setpoint = 71
                        thisCircuit.HeatingCircuit.HeatExchanger.Setpoint = 71
                    Case tpdxEnums.CircuitType.HD_BoilerCHPTank
                        Dim thisCircuit = DirectCast(circuit, hdcircBoilerCHPTank)
                        thisCircuit.HeatingCircuit.Boiler.Setpoint = 71
                        thisCircuit.HeatingCircuit.HeatExchanger.Setpoint = 71
                    Case tpdxEnums.CircuitType.HDC_CHP
                        Dim thisCircuit = DirectCast(circuit, trigenCHPAbs)
                        Dim thisHeatingCircuit = DirectCast(thisCircuit.HeatingCircuit, hcircBoilerCHPPort)
                        thisHeatingCircuit.Boiler.Setpoint = 71
                        thisHeatingCircuit.HeatExchanger.Setpoint = 71

                End Select

            End If

        Next
    End Sub

End Class
