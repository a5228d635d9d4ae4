' Sets fan flow rates, fan SFP values and per-zone NotionalFPS or ReferenceFPS figures on a TPDx
' model. It also forces boiler and heat-exchanger setpoints to 71, and attaches two design
' conditions to the components of a model before coil sizing. SizeFlowRatesNotional and
' SizeFlowRatesReference each first build per-zone dictionaries from the model with
' DictionaryGenObj. They then walk the systems and their members, find each zone by GUID both in
' the Building's own zones and in TPDxSource, and write results into the TPDx member fans and the
' Building zone. Both check the optional BackgroundWorker after the dictionaries are built and
' before each system and each circuit, and return at once on cancellation. NotionalGenerationObj
' only keeps the arguments for a notional run and forwards the data and worker to GenerateNotional
' when Run is called.
Imports TPDx

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' A new document is created for every Building instance by this field initialiser.
    ''' </summary>
    Private tbdDoc_forUval As New TBD.TBDDocument

    Partial Private Class NotionalGenerationObj
        Private tbdBuilding As TBD.Building
        ''' <summary>
        ''' Typed as Object and passed on unchanged by Run.
        ''' </summary>
        Private DataObj As Object
        ''' <summary>
        ''' Worker handed to GenerateNotional; it is Nothing if the caller passed Nothing.
        ''' </summary>
        Private BGWObj As System.ComponentModel.BackgroundWorker
        Private Project As Project
        Private MsgHandle As Integer
        ''' <summary>
        ''' This field and runData stay Nothing unless the optional constructor arguments supply
        ''' them.
        ''' </summary>
        Private liveT3DDoc As TAS3D.T3DDocument = Nothing
        Private runData As Run = Nothing

        ''' <summary>
        ''' Only copies arguments into fields and starts no work. _runData is declared as Object but
        ''' stored in a Run field, so it is converted to Run on assignment.
        ''' </summary>
        Public Sub New(data As Object, bgw As System.ComponentModel.BackgroundWorker, proj As Project, handle As Integer, Optional _t3dDoc As TAS3D.T3DDocument = Nothing, Optional _runData As Object = Nothing)
            Me.DataObj = data
            Me.BGWObj = bgw
            Me.Project = proj
            Me.MsgHandle = handle
            Me.liveT3DDoc = _t3dDoc
            Me.runData = _runData
        End Sub

        ''' <summary>
        ''' Returns whatever GenerateNotional returns for the stored data and worker. The project,
        ''' handle, T3D document and run data are kept on the object, not passed as arguments.
        ''' </summary>
        Public Function Run(Optional ByVal isEcobim As Boolean = False) As Boolean
            Return GenerateNotional(DataObj, BGWObj, isEcobim)
        End Function

    End Class

#Region "Notional Building Specific Code"

#Region "SizeFlowRatesNotional"

    ''' <summary>
    ''' Fills the notional model zone by zone and stores each NotionalFPS on the matching Building
    ''' zone. OccupiedUnheated and NaturalVent zones get 0, ExtractOnly zones copy their flow from
    ''' the run's actual template, and the other handled types combine the NCMEquation functions
    ''' with fixed SFP values. It ends by setting the boiler circuit setpoints.
    ''' </summary>
    Private Sub SizeFlowRatesNotional(tpdxModel As TPDx.Model, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal runData As Run = Nothing)
        Dim dict As New DictionaryGenObj
        ' The dictionaries must be built from this same model before any lookup below. Every zone
        ' GUID read later needs an entry, otherwise the Dictionary indexer throws
        ' KeyNotFoundException.
        dict.GenerateDictionaries(tpdxModel, bgw)
        ' Skips all sizing if cancellation was requested while the dictionaries were being built;
        ' with no worker the work always runs.
        If bgw Is Nothing OrElse Not bgw.CancellationPending Then
            ' Four dictionaries keyed by zone GUID; the branches below read the heating and
            ' cooling ones.
            Dim NotinoalPowerSystemNotionalPowerDict As Dictionary(Of String, Double) =
                dict.GetPSHDict()
            Dim NotionalPowerSystemNotionalCoolingPowerDict As Dictionary(Of String, Double) =
                dict.GetPSCDict()
            Dim ReferencePowerGeneratorNotionalHeatingPowerDict As Dictionary(Of String, Double) =
                dict.GetPGHDict()
            Dim ReferencePowerGeneratorNotionalCoolingPowerDict As Dictionary(Of String, Double) =
                dict.GetPGCDict()

            Dim cRun As Run = Project.CurrentRun
            ' GetType Is GetType(Run) matches the exact type only, so an object of a class derived
            ' from Run falls back to Project.CurrentRun. cRun is used by the ExtractOnly branch to
            ' reach the actual template.
            If runData IsNot Nothing AndAlso runData.GetType Is GetType(Run) Then
                cRun = runData
            End If

            ' System types not listed in the Select below are left untouched, and their zones keep
            ' whatever NotionalFPS they already had.
            For Each SYS As TPDx.HVACSystem In tpdxModel.Systems
                ' Checked once per system, so a cancel takes effect between systems. Zones not yet
                ' reached keep their previous values, and the circuit setpoints below are not
                ' applied.
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return
                If Not SYS Is Nothing Then
                    Dim R As TPDx.BRUKL_System = CType(SYS.RegsObject, TPDx.BRUKL_System)
                    Select Case SYS.Type
                        Case tpdxEnums.SystemType.OccupiedUnheated
                            For Each mem As TPDx.sysOccupiedUnheatedMember In SYS.Members
                                ' OccupiedUnheated and NaturalVent members get no fan sizing; only
                                ' the zone figure is set to 0.
                                GetZoneByGUID(mem.Zone.GUID).NotionalFPS =
                                    0.0
                            Next
                        Case tpdxEnums.SystemType.NaturalVent
                            For Each mem As TPDx.sysNatVentMember In SYS.Members
                                GetZoneByGUID(mem.Zone.GUID).NotionalFPS =
                                    0.0
                            Next
                        Case tpdxEnums.SystemType.MechVent
                            For Each mem As TPDx.sysMechVentMember In SYS.Members
                                ' The Building-side zone receives NotionalFPS, while the TPDx
                                ' member receives the fan flows and SFPs.
                                Dim bLD As Zone = GetZoneByGUID(mem.Zone.GUID)
                                Dim activityEntry As HelperClasses.ActivityData = Nothing
                                ' Acts as a 0 or 1 adder to the fresh-air SFP. When the activity's
                                ' isHEPADef flag is set, 0.9 becomes 1.9 and 1 becomes 2.
                                Dim isHEPA As Single = 0
                                activityEntry = Project.ActivityLookupv5_2(bLD.ActivityID)
                                ' A lookup that yields Nothing leaves isHEPA at 0.
                                If activityEntry IsNot Nothing AndAlso activityEntry.isHEPADef Then
                                    isHEPA = 1
                                End If

                                Dim NPS As Double =
                                    NotinoalPowerSystemNotionalPowerDict(mem.Zone.GUID)
                                ' PGH stays 0 in this branch, so NCMEquation12 below gets the
                                ' zone's heating value and zero.
                                Dim PGH As Double = 0
                                ' Supply flow comes from NCMEquation13 with the fixed 0.95 and the
                                ' zone's FARlower and FARmax. The same value is used for both
                                ' fresh-air and extract flow.
                                Dim SUPFanFlow As Double =
                                    NCMEquation13(0.95, bLD.FARlower, bLD.FARmax)

                                Dim hasHRF As Boolean = False
                                Dim extractType As tpdxEnums.ExtractFanType = tpdxEnums.ExtractFanType.Intermittent
                                ' Heat recovery and extract type are read from the source model's
                                ' system for this zone, not from SYS, so a zone whose source
                                ' system is MechVentHR is handled as heat-recovering. Any other
                                ' source type keeps hasHRF False and Intermittent extract.
                                Dim tpdxZone As TPDx.Zone = TPDxSource.ZoneByGUID(mem.Zone.GUID)
                                Select Case tpdxZone.System.Type
                                    Case tpdxEnums.SystemType.MechVent
                                        Dim sourceSys As sysMechVent = DirectCast(tpdxZone.System, sysMechVent)
                                        hasHRF = sourceSys.FreshAirIsHeated
                                        extractType = sourceSys.ExtractFanType
                                    Case tpdxEnums.SystemType.MechVentHR
                                        hasHRF = True
                                        extractType = tpdxEnums.ExtractFanType.Intermittent
                                End Select

                                ' Flows are written before the SFPs. The FPS formulas below take
                                ' SUPFanFlow directly, so this order does not change the result.
                                mem.FreshAirFan.FlowRate =
                                    SUPFanFlow
                                mem.ExtractFan.FlowRate =
                                    SUPFanFlow
                                If hasHRF = True Then
                                    ' Heat-recovery path: fresh-air SFP is 1 (2 with isHEPA) and
                                    ' extract SFP is 0.8. FPS is then built from NCMEquation12, 4,
                                    ' 5 and 3, with a fixed 0.3 passed in the terminal fan
                                    ' position.
                                    mem.FreshAirFan.SFP = 1 + isHEPA
                                    mem.ExtractFan.SFP = 0.8
                                    Dim HeatRecoveryEfficiency As Double =
                                        NCMEquation12(NPS, PGH)
                                    Dim SumSFP As Double =
                                        NCMEquation4(SUPFanFlow,
                                                     mem.FreshAirFan.SFP + mem.ExtractFan.SFP,
                                                     HeatRecoveryEfficiency,
                                                     0.3)
                                    Dim substring1 As Double =
                                        NCMEquation5(SUPFanFlow,
                                                     HeatRecoveryEfficiency,
                                                     mem.FreshAirFan.SFP + mem.ExtractFan.SFP)
                                    bLD.NotionalFPS =
                                        NCMEquation3(SumSFP, substring1)
                                Else
                                    mem.FreshAirFan.SFP = 0.9 + isHEPA
                                    ' An ExtractFanType outside these three cases leaves the
                                    ' extract SFP at the value already on the member.
                                    Select Case extractType
                                        Case tpdxEnums.ExtractFanType.Continuous
                                            mem.ExtractFan.SFP = 0.4
                                        Case tpdxEnums.ExtractFanType.Intermittent
                                            mem.ExtractFan.SFP = 0.6
                                        Case tpdxEnums.ExtractFanType.None
                                            mem.ExtractFan.SFP = 0.0
                                    End Select
                                    ' Without heat recovery, FPS is the combined SFP times supply
                                    ' flow. For example, intermittent extract, no isHEPA and a
                                    ' flow of 2.0 give (0.9 + 0.6) × 2.0 = 3.0.
                                    Dim ru85val As Double = (mem.FreshAirFan.SFP + mem.ExtractFan.SFP) * SUPFanFlow
                                    bLD.NotionalFPS = ru85val
                                End If
                            Next
                        Case tpdxEnums.SystemType.ExtractOnly
                            For Each mem As TPDx.sysExtractOnlyMember In SYS.Members
                                ' Flow and the remote-fan flag come from the matching member in
                                ' the chosen run's actual template, so the notional ExtractOnly
                                ' zone copies that member's extract flow.
                                Dim refmem As TPDx.sysExtractOnlyMember = cRun.ActualFileSet.TPDxTemplate.ZoneByGUID(mem.Zone.GUID).System.FindMemberByGUID(mem.Zone.GUID)
                                Dim bld As Zone = GetZoneByGUID(mem.Zone.GUID)
                                Dim NPS As Double =
                                       NotinoalPowerSystemNotionalPowerDict(mem.Zone.GUID)
                                Dim SFP As Double = 0.0
                                mem.ExtractFan.FlowRate = refmem.ExtractFan.FlowRate
                                ' Remote extract fans get 0.6 and others 0.4. FPS is that SFP
                                ' times the copied flow, so a flow of 0.5 gives 0.3 or 0.2.
                                If refmem.RemoteExtractFan Then
                                    SFP =
                                           6 / 10.0
                                Else
                                    SFP = 4 / 10.0
                                End If
                                mem.ExtractFan.SFP = SFP
                                Dim FPS As Double =
                                       SFP * mem.ExtractFan.FlowRate
                                bld.NotionalFPS = FPS
                            Next
                        Case tpdxEnums.SystemType.Fancoil
                            ' Fancoil members use both the heating and the cooling dictionary
                            ' values. The source system type decides which fan SFPs are
                            ' overwritten before the shared NCMEquation chain runs.
                            For Each mem As sysFancoilMember In SYS.Members
                                Dim bLD As Zone = GetZoneByGUID(mem.Zone.GUID)
                                Dim activityEntry As HelperClasses.ActivityData = Nothing
                                Dim isHEPA As Single = 0
                                activityEntry = Project.ActivityLookupv5_2(bLD.ActivityID)
                                If activityEntry IsNot Nothing AndAlso activityEntry.isHEPADef Then
                                    isHEPA = 1
                                End If

                                Dim NPS As Double =
                                       NotinoalPowerSystemNotionalPowerDict(mem.Zone.GUID)
                                Dim NPC As Double =
                                       NotionalPowerSystemNotionalCoolingPowerDict(mem.Zone.GUID)
                                Dim SUPFanFlow As Double =
                                       NCMEquation13(0.95, bLD.FARlower, bLD.FARmax)

                                Dim tpdxZone As TPDx.Zone =
                                       TPDxSource.ZoneByGUID(mem.Zone.GUID)
                                Select Case tpdxZone.System.Type
                                    ' VRF source zones zero every fan SFP and both exchanger
                                    ' efficiencies, so the fan sums passed to the equations below
                                    ' are 0.
                                    Case TPDx.tpdxEnums.SystemType.VRF
                                        mem.FreshAirFan.SFP = 0.0
                                        mem.TerminalFan.SFP = 0.0
                                        mem.ExtractFan.SFP = 0.0
                                        mem.Exchanger.SensibleEfficiency = 0.0
                                        mem.Exchanger.LatentEfficiency = 0.0
                                    ' VRFMechVent sources zero the terminal fan and take the
                                    ' extract SFP from the source system's extract type, using the
                                    ' same values as the MechVent branch.
                                    Case TPDx.tpdxEnums.SystemType.VRFMechVent
                                        mem.FreshAirFan.SFP =
                                          0.9 + isHEPA
                                        mem.TerminalFan.SFP = 0.0
                                        Select Case DirectCast(tpdxZone.System, TPDx.sysVRFMechVent).ExtractFanType
                                            Case tpdxEnums.ExtractFanType.Continuous
                                                mem.ExtractFan.SFP = 0.4
                                            Case tpdxEnums.ExtractFanType.Intermittent
                                                mem.ExtractFan.SFP = 0.6
                                            Case tpdxEnums.ExtractFanType.None
                                                mem.ExtractFan.SFP = 0.0
                                        End Select
                                    ' Any other source type only sets the fresh-air SFP. The
                                    ' terminal and extract SFPs keep the values already on the
                                    ' member and go into the equations as they are.
                                    Case Else
                                        mem.FreshAirFan.SFP =
                                          0.9 + isHEPA
                                End Select
                                ' NCMEquation12 turns the zone's heating and cooling values into
                                ' PGH. PGH is an input to the next two equations and is also used
                                ' below as the terminal fan flow rate.
                                Dim PGH As Double =
                                       NCMEquation12(NPS, NPC)
                                Dim SumSFP As Double =
                                       NCMEquation4(SUPFanFlow,
                                                    mem.FreshAirFan.SFP + mem.ExtractFan.SFP,
                                                    PGH,
                                                    mem.TerminalFan.SFP)
                                Dim substring1 As Double =
                                       NCMEquation5(SUPFanFlow,
                                                    PGH,
                                                    mem.FreshAirFan.SFP + mem.ExtractFan.SFP)
                                ' FPS is NCMEquation3 of the NCMEquation4 and NCMEquation5
                                ' results, the same chain used by the heat-recovery MechVent path.
                                bLD.NotionalFPS =
                                       NCMEquation3(SumSFP,
                                                    substring1)
                                ' The flows are assigned after FPS is computed. The equations
                                ' already took SUPFanFlow and PGH directly, so moving these lines
                                ' would not change NotionalFPS.
                                mem.FreshAirFan.FlowRate =
                                       SUPFanFlow
                                mem.ExtractFan.FlowRate =
                                       SUPFanFlow
                                mem.TerminalFan.FlowRate =
                                       PGH
                            Next
                        Case tpdxEnums.SystemType.FCUHeatingOnly
                            ' FCUHeatingOnly members follow the fancoil chain with the cooling
                            ' value fixed at 0 and only the fresh-air SFP overwritten. Extract and
                            ' terminal SFPs are read from the member as they stand.
                            For Each mem As sysFancoilHeatingOnlyMember In SYS.Members
                                Dim bLD As Zone = GetZoneByGUID(mem.Zone.GUID)
                                Dim activityEntry As HelperClasses.ActivityData = Nothing
                                Dim isHEPA As Single = 0
                                activityEntry = Project.ActivityLookupv5_2(bLD.ActivityID)
                                If activityEntry IsNot Nothing AndAlso activityEntry.isHEPADef Then
                                    isHEPA = 1
                                End If

                                Dim NPS As Double =
                                       NotinoalPowerSystemNotionalPowerDict(mem.Zone.GUID)
                                ' With cooling at 0, PGH depends only on the zone's heating
                                ' dictionary value.
                                Dim NPC As Double = 0.0
                                Dim SUPFanFlow As Double =
                                       NCMEquation13(0.95, bLD.FARlower, bLD.FARmax)
                                mem.FreshAirFan.SFP =
                                    0.9 + isHEPA
                                Dim PGH As Double = NCMEquation12(NPS, NPC)
                                Dim SumSFP As Double = NCMEquation4(SUPFanFlow, mem.FreshAirFan.SFP + mem.ExtractFan.SFP, PGH, mem.TerminalFan.SFP)
                                Dim substring1 As Double =
                                    NCMEquation5(SUPFanFlow, PGH, mem.FreshAirFan.SFP + mem.ExtractFan.SFP)
                                bLD.NotionalFPS =
                                    NCMEquation3(SumSFP, substring1)
                                mem.FreshAirFan.FlowRate =
                                    SUPFanFlow
                                mem.ExtractFan.FlowRate =
                                    SUPFanFlow
                                mem.TerminalFan.FlowRate =
                                    PGH
                            Next
                        Case tpdxEnums.SystemType.MixedMode
                            ' MixedMode members repeat the FCUHeatingOnly steps but read the
                            ' cooling value from the cooling dictionary instead of using 0.
                            For Each mem As sysMixedModeMember In SYS.Members
                                Dim bLD As Zone = GetZoneByGUID(mem.Zone.GUID)
                                Dim activityEntry As HelperClasses.ActivityData = Nothing
                                Dim isHEPA As Single = 0
                                activityEntry = Project.ActivityLookupv5_2(bLD.ActivityID)
                                If activityEntry IsNot Nothing AndAlso activityEntry.isHEPADef Then
                                    isHEPA = 1
                                End If
                                Dim NPS As Double =
                                       NotinoalPowerSystemNotionalPowerDict(mem.Zone.GUID)
                                Dim NPc As Double =
                                       NotionalPowerSystemNotionalCoolingPowerDict(mem.Zone.GUID)
                                Dim SUPFanFlow As Double =
                                       NCMEquation13(0.95, bLD.FARlower, bLD.FARmax)

                                mem.FreshAirFan.SFP =
                                       0.9 + isHEPA
                                Dim PGH As Double =
                                       NCMEquation12(NPS, NPc)
                                Dim SumSFP As Double =
                                       NCMEquation4(SUPFanFlow, mem.FreshAirFan.SFP + mem.ExtractFan.SFP, PGH, mem.TerminalFan.SFP)
                                Dim substring1 As Double =
                                       NCMEquation5(SUPFanFlow, PGH, mem.FreshAirFan.SFP + mem.ExtractFan.SFP)
                                bLD.NotionalFPS =
                                       NCMEquation3(SumSFP, substring1)
                                mem.FreshAirFan.FlowRate =
                                       SUPFanFlow
                                mem.ExtractFan.FlowRate =
                                       SUPFanFlow
                                mem.TerminalFan.FlowRate =
                                       PGH
                            Next
                    End Select
                End If
            Next
            ' Circuit setpoints are set only after every system is done. Circuit types not listed
            ' below keep their setpoints.
            For Each BSCct As TPDx.BaseCircuit In tpdxModel.Plantroom.Circuits
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return
                If Not BSCct Is Nothing Then
                    Select Case BSCct.Type
                        ' The communal water and process collector circuits are matched here so
                        ' they are left unchanged.
                        Case tpdxEnums.CircuitType.CommunalWWHS,
                                                tpdxEnums.CircuitType.CommunalCWHS,
                                                tpdxEnums.CircuitType.ProcessCollector
                        ' Each boiler circuit, plain or wrapped in a tank, SHW or CHP circuit, has
                        ' its boiler setpoint set to 71. Wrapped circuits are reached through
                        ' HeatingCircuit, and DirectCast throws InvalidCastException if that
                        ' circuit is not of the cast type.
                        Case tpdxEnums.CircuitType.HeatingLTHW
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(BSCct, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoiWTank
                            Dim oDBSCct As TPDx.hdcircBoilerTank =
                                                    DirectCast(BSCct, TPDx.hdcircBoilerTank)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoiSHW
                            Dim oDBSCct As TPDx.hdcircBoiler1TankSHW =
                                                    DirectCast(BSCct, TPDx.hdcircBoiler1TankSHW)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoi2SHW
                            Dim oDBSCct As TPDx.hdcircBoiler2TankSHW =
                                                    DirectCast(BSCct, TPDx.hdcircBoiler2TankSHW)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingCHP
                            Dim oDBSCct As TPDx.hdcircBoilerCHP =
                                                    DirectCast(BSCct, TPDx.hdcircBoilerCHP)
                            ' CHP circuits set the heat-exchanger setpoint to 71 as well, so the
                            ' boiler and heat exchanger on the circuit share it.
                            oDBSCct.HeatingCircuit.Boiler.Setpoint = 71
                            oDBSCct.HeatingCircuit.HeatExchanger.Setpoint = 71
                        Case tpdxEnums.CircuitType.TrigenicCHP
                            Dim oDBSCct As TPDx.trigenCHPAbs =
                                 DirectCast(BSCct, TPDx.trigenCHPAbs)
                            ' The TrigenicCHP circuit's HeatingCircuit is cast to
                            ' hcircBoilerCHPPort to reach its boiler and heat exchanger.
                            DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircBoilerCHPPort).Boiler.Setpoint = 71
                            DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircBoilerCHPPort).HeatExchanger.Setpoint = 71
                    End Select
                End If
            Next
        End If
    End Sub

#End Region

#Region "SizeFlowRates 'Reference'"

    ''' <summary>
    ''' Reference sizing touches Fancoil systems only. It sets fresh-air and extract flows to the
    ''' zone's FARmax and the terminal flow to the NCMEquation12 result, then sets ReferenceFPS from
    ''' the extract flow of the zone's source system. The circuit setpoint pass afterwards is the
    ''' same as in the notional routine.
    ''' </summary>
    Private Sub SizeFlowRatesReference(tpdxModel As TPDx.Model, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing)
        Dim dict As New DictionaryGenObj
        dict.GenerateDictionaries(tpdxModel, bgw)
        If bgw Is Nothing OrElse Not bgw.CancellationPending Then
            Dim referencePowerSystemHeatingDict As Dictionary(Of String, Double) =
    dict.GetPSHDict()
            Dim referencePowerSystemCoolingDict As Dictionary(Of String, Double) =
    dict.GetPSCDict()
            Dim referencePowerGeneratorHeatingDict As Dictionary(Of String, Double) =
    dict.GetPGHDict()
            Dim referencePowerGeneratorCoolingDict As Dictionary(Of String, Double) =
    dict.GetPGCDict()

            With tpdxModel
                For Each SYS As TPDx.HVACSystem In .Systems
                    If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return
                    If Not SYS Is Nothing Then
                        Select Case SYS.Type
                            Case TPDx.tpdxEnums.SystemType.Fancoil
                                For Each mem As TPDx.sysFancoilMember In SYS.Members
                                    Dim bLD As Zone =
    GetZoneByGUID(mem.Zone.GUID)
                                    Dim referenceHeating As Double
                                    Dim referenceCooling As Double
                                    ' A missing dictionary entry is rethrown as a plain Exception
                                    ' naming the zone, so the caller sees which zone had no
                                    ' reference results. The original exception is not attached as
                                    ' the inner exception.
                                    Try
                                        referenceHeating =
    referencePowerSystemHeatingDict(mem.Zone.GUID)
                                        referenceCooling =
    referencePowerSystemCoolingDict(mem.Zone.GUID)
                                    Catch ex As Exception
                                        Throw New Exception(
                                            "No results found for """ & bLD.Name & """ in Reference building.")
                                    End Try
                                    ' Combines the zone's reference heating and cooling values;
                                    ' the result is also written below as the terminal fan flow.
                                    Dim ru2112 As Double = NCMEquation12(referenceHeating, referenceCooling)
                                    Dim ru53 As Double = NCMEquation4(bLD.FARmax, mem.FreshAirFan.SFP + mem.ExtractFan.SFP, ru2112, mem.TerminalFan.SFP)
                                    Dim substring1 As Double = NCMEquation5(bLD.FARmax, ru2112, mem.FreshAirFan.SFP + mem.ExtractFan.SFP)
                                    ' ReferenceFPS starts at 0 and keeps that value when the
                                    ' source system is not ExtractOnly, MechVent or VRFMechVent.
                                    bLD.ReferenceFPS =
    0.0
                                    'Find a parent type for comparison
                                    Dim BSsys As TPDx.HVACSystem =
    (TPDxSource.ZoneByGUID(mem.Zone.GUID).System)
                                    ' The factor depends on the zone's system in TPDxSource rather
                                    ' than on the fancoil system being sized. Each case takes 0.8
                                    ' or 0.5 times the extract flow of that source member.
                                    Select Case BSsys.Type
                                        Case TPDx.tpdxEnums.SystemType.ExtractOnly
                                            Dim referenceExtractOnlyMember As TPDx.sysExtractOnlyMember = DirectCast((DirectCast(BSsys, TPDx.sysExtractOnly)).FindMemberByGUID(mem.Zone.GUID), TPDx.sysExtractOnlyMember)
                                            'Get the Reference Extract Fan Flowrate
                                            Dim referenceExtractOnlyExtractFanFlowRate As Double = referenceExtractOnlyMember.ExtractFan.FlowRate

                                            ' The remote-fan flag is read from the source system,
                                            ' not the member. Remote extract uses 0.8 and
                                            ' otherwise 0.5, so a source extract flow of 1.2 gives
                                            ' 0.96 or 0.6.
                                            If DirectCast(BSsys, TPDx.sysExtractOnly).RemoteExtractFan = True Then
                                                bLD.ReferenceFPS =
            (0.8 * referenceExtractOnlyExtractFanFlowRate)
                                            Else
                                                bLD.ReferenceFPS =
            (0.5 * referenceExtractOnlyExtractFanFlowRate)
                                            End If

                                        Case TPDx.tpdxEnums.SystemType.MechVent
                                            Dim referenceMechVentMember As TPDx.sysMechVentMember = DirectCast((DirectCast(BSsys, TPDx.sysMechVent)).FindMemberByGUID(mem.Zone.GUID), TPDx.sysMechVentMember)
                                            'Get the Reference ExtractFan Flowrate
                                            Dim referenceMechVentExtractFanFlowRate As Double = referenceMechVentMember.ExtractFan.FlowRate

                                            ' Every extract type except Intermittent, including
                                            ' Continuous and None, takes the 0.8 factor.
                                            If DirectCast(BSsys, TPDx.sysMechVent).ExtractFanType <> tpdxEnums.ExtractFanType.Intermittent Then
                                                bLD.ReferenceFPS =
            (0.8 * referenceMechVentExtractFanFlowRate)
                                            Else
                                                bLD.ReferenceFPS =
            (0.5 * referenceMechVentExtractFanFlowRate)
                                            End If

                                        Case TPDx.tpdxEnums.SystemType.VRFMechVent
                                            Dim referenceVRFMechVentMember As TPDx.sysVRFMechVentMember = DirectCast((DirectCast(BSsys, TPDx.sysVRFMechVent)).FindMemberByGUID(mem.Zone.GUID), TPDx.sysVRFMechVentMember)
                                            'Get the Reference ExtractFan Flowrate
                                            Dim referenceVRFMechVentExtractFanFlowRate As Double = referenceVRFMechVentMember.ExtractFan.FlowRate

                                            ' Same rule as MechVent: every extract type except
                                            ' Intermittent takes 0.8.
                                            If DirectCast(BSsys, TPDx.sysVRFMechVent).ExtractFanType <> tpdxEnums.ExtractFanType.Intermittent Then
                                                bLD.ReferenceFPS =
            (0.8 * referenceVRFMechVentExtractFanFlowRate)
                                            Else
                                                bLD.ReferenceFPS =
            (0.5 * referenceVRFMechVentExtractFanFlowRate)
                                            End If

                                    End Select
                                    ' Reference fans run at FARmax rather than the NCMEquation13
                                    ' flow used in the notional model.
                                    mem.FreshAirFan.FlowRate =
                                            bLD.FARmax
                                    mem.ExtractFan.FlowRate =
                                            bLD.FARmax
                                    mem.TerminalFan.FlowRate =
                                            ru2112
                                Next
                        End Select
                    End If
                Next
            End With
            ' Same setpoint pass as in the notional routine; a cancel request between circuits
            ' stops it part way.
            For Each BSCct As TPDx.BaseCircuit In tpdxModel.Plantroom.Circuits
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return
                If Not BSCct Is Nothing Then
                    Select Case BSCct.Type
                        Case tpdxEnums.CircuitType.CommunalWWHS,
                                                tpdxEnums.CircuitType.CommunalCWHS,
                                                tpdxEnums.CircuitType.ProcessCollector
                        Case tpdxEnums.CircuitType.HeatingLTHW
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(BSCct, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoiWTank
                            Dim oDBSCct As TPDx.hdcircBoilerTank =
                                                    DirectCast(BSCct, TPDx.hdcircBoilerTank)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoiSHW
                            Dim oDBSCct As TPDx.hdcircBoiler1TankSHW =
                                                    DirectCast(BSCct, TPDx.hdcircBoiler1TankSHW)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingDBoi2SHW
                            Dim oDBSCct As TPDx.hdcircBoiler2TankSHW =
                                                    DirectCast(BSCct, TPDx.hdcircBoiler2TankSHW)
                            Dim oBSCct As TPDx.hcircOneBoiler =
                                                    DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircOneBoiler)
                            oBSCct.Boiler.Setpoint = 71
                        Case tpdxEnums.CircuitType.HeatingCHP
                            Dim oDBSCct As TPDx.hdcircBoilerCHP =
                                                    DirectCast(BSCct, TPDx.hdcircBoilerCHP)
                            oDBSCct.HeatingCircuit.Boiler.Setpoint = 71
                            oDBSCct.HeatingCircuit.HeatExchanger.Setpoint = 71
                        Case tpdxEnums.CircuitType.TrigenicCHP
                            Dim oDBSCct As TPDx.trigenCHPAbs =
                                 DirectCast(BSCct, TPDx.trigenCHPAbs)
                            DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircBoilerCHPPort).Boiler.Setpoint = 71
                            DirectCast(oDBSCct.HeatingCircuit, TPDx.hcircBoilerCHPPort).HeatExchanger.Setpoint = 71
                    End Select
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Creates two new design conditions, adds both to the plantroom and points each matching
    ''' component at one. Chillers, cooling coils, PV panels and CHPSum CHPs take the Summer
    ''' condition; boilers, heating coils, radiators, panel heaters and the other CHPs take the NCM
    ''' one. Each call appends two more conditions, so calling it twice on one model leaves four.
    ''' </summary>
    Private Sub SetupActualCoilSizing(tpdxModel As TPDx.Model)
        Dim ccDC As TPDx.DesignCondition =
            New TPDx.DesignCondition(tpdxEnums.DesignConditionType.Summer, "Summer", 2881, 6552)
        tpdxModel.Plantroom.DesignConditions.Add(ccDC)
        Dim hcDC As TPDx.DesignCondition =
            New TPDx.DesignCondition(tpdxEnums.DesignConditionType.NCM, "NCM Design Day", 1, 24)
        tpdxModel.Plantroom.DesignConditions.Add(hcDC)
        ' Plantroom circuit components come first, then system-level components, then each
        ' member's components, then renewables. Each assignment stands alone, so the order does
        ' not change the result.
        For Each bsc As TPDx.BaseCircuit In tpdxModel.Plantroom.Circuits
            For Each comp As TPDx.compBase In bsc.Components
                Select Case comp.ComponentType
                    Case TPDx.tpdxEnums.ComponentType.Boiler
                        DirectCast(comp, TPDx.compBoiler).
                        DesignCondition = hcDC
                    Case TPDx.tpdxEnums.ComponentType.Chiller
                        DirectCast(comp, TPDx.compChiller).DesignCondition = ccDC
                    Case TPDx.tpdxEnums.ComponentType.ChillerAbsorption
                        DirectCast(comp, TPDx.compAbsChiller).DesignCondition = ccDC
                    Case TPDx.tpdxEnums.ComponentType.CHP
                        Dim ch As TPDx.compCHP = DirectCast(comp, TPDx.compCHP)
                        ' CHPs using the CHPSum size method take the summer condition; every other
                        ' size method takes the NCM condition.
                        If ch.SizeMethod = TPDx.tpdxEnums.CHPSizeMethod.CHPSum Then
                            ch.DesignCondition = ccDC
                        Else
                            ch.DesignCondition = hcDC
                        End If
                End Select
            Next
        Next
        For Each sys As TPDx.HVACSystem In tpdxModel.Systems
            If Not sys Is Nothing Then
                ' Component types not matched fall into the empty Case Else and keep their
                ' existing design condition.
                For Each comp As TPDx.compBase In sys.Components
                    Select Case comp.ComponentType
                        Case tpdxEnums.ComponentType.CoolingCoil
                            DirectCast(comp, TPDx.compCoolCoil).
                                    DesignCondition = ccDC
                        Case tpdxEnums.ComponentType.PanelHeater,
                             tpdxEnums.ComponentType.Radiator
                            DirectCast(comp, TPDx.compZoneHeating).DesignCondition = hcDC
                        Case tpdxEnums.ComponentType.HeatingCoil
                            DirectCast(comp, TPDx.compHeatCoil).
                                        DesignCondition = hcDC
                        Case Else
                    End Select
                Next
                ' Member components are checked for the same component types as system-level ones
                ' and get the same conditions.
                For Each mem As TPDx.HVACSystemMember In sys.Members
                    For Each comp As TPDx.compBase In mem.Components
                        Select Case comp.ComponentType
                            Case tpdxEnums.ComponentType.CoolingCoil
                                DirectCast(comp, TPDx.compCoolCoil).
                                        DesignCondition = ccDC
                            Case tpdxEnums.ComponentType.PanelHeater,
                             tpdxEnums.ComponentType.Radiator
                                DirectCast(comp, TPDx.compZoneHeating).DesignCondition = hcDC
                            Case tpdxEnums.ComponentType.HeatingCoil
                                DirectCast(comp,
                                                TPDx.compHeatCoil).DesignCondition =
                                                   hcDC
                            Case Else
                        End Select
                    Next
                Next
            End If
        Next
        ' Among renewables, only PV panels take a design condition, and it is the summer one.
        For Each ren As TPDx.Renewable In tpdxModel.Plantroom.Renewables
            If ren.Type = tpdxEnums.RenewableType.PVPanels Then
                DirectCast(ren, TPDx.PVPanel).DesignCondition = ccDC
            End If
        Next
    End Sub

#End Region

#Region "All Building Specific Code"

#End Region

End Class
