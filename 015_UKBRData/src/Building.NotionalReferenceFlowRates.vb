' Sets fan flow rates and specific fan powers for notional and reference models, writes a per-zone
' fan power figure onto this building's zones, and forces boiler setpoints on heating circuits.
' Both sizing routines first build dictionaries keyed by zone GUID through DictionaryGenObj, then
' walk each HVAC system by type, resolving every member's zone with GetZoneByGUID before the
' plantroom circuits are touched. When a BackgroundWorker is given, it is polled after dictionary
' generation and at the start of each system and circuit pass, so a cancel can leave the model
' partly updated. SetupActualCoilSizing adds two design conditions and binds plant, system and
' member components to them. NotionalGenerationObj stores the inputs for a notional run and hands
' them to GenerateNotional.
Imports System.ComponentModel
Imports TBD
Imports System.Windows.Forms
Imports System.Math
Imports TASAuto
Imports TPDx

Partial Public Class Building

    ''' <summary>
    ''' Each Building instance creates its own TBDDocumentClass when constructed, because the field
    ''' initializer runs once per instance.
    ''' </summary>
    Dim tbdDoc_forUval As TBD.TBDDocument = New TBD.TBDDocumentClass()

#Region "Notional Fans/Heating/Cooling Sizing for Uval Calc"
    ''' <summary>
    ''' Writes Zone.NotionalFPS for members of the system types matched below and sets their fans'
    ''' SFP and FlowRate. Zones in unmatched system types keep their previous NotionalFPS. Every
    ''' member zone GUID must be a key of the heating dictionary, and of the cooling one for fancoil
    ''' and mixed-mode systems, or Item throws KeyNotFoundException.
    ''' </summary>
    Private Sub SizeFlowRatesNotional(ByVal tpdxModel As TPDx.Model, Optional ByVal bgw As BackgroundWorker = Nothing)

        Dim DictObj As New DictionaryGenObj
        ' The worker is passed into dictionary generation, so cancellation is checked right after
        ' it, before any model values are changed.
        DictObj.GenerateDictionaries(tpdxModel, bgw)
        If Not bgw Is Nothing Then
            If bgw.CancellationPending Then
                Exit Sub
            End If
        End If

        'Get zone occupancy dictionary.
        Dim ZoneOccupDict As Dictionary(Of String, Double) = DictObj.GetPSHDict
        ' Only the fancoil and mixed-mode branches read this second dictionary; the other branches
        ' pass zero or nothing in its place.
        Dim ZoneOccupDictC As Dictionary(Of String, Double) = DictObj.GetPSCDict
        Dim ZoneG490Dict As Object = DictObj.GetPGHDict
        Dim ZoneG490DictC As Object = DictObj.GetPGCDict

        For Each HVACSys As HVACSystem In tpdxModel.Systems
            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    Exit Sub
                End If
            End If

            ' Null entries in the systems collection are skipped rather than dereferenced.
            If HVACSys Is Nothing = False Then
                Dim BRUKLSystemObj As BRUKL_System = HVACSys.RegsObject
                Select Case HVACSys.Type
                    ' Cooled-unheated and natural-vent zones get zero fan power, and their fans
                    ' are not touched.
                    Case tpdxEnums.SystemType.CooledOccupiedUnheated
                        For Each member As sysOccupiedUnheatedMember In HVACSys.Members
                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            thisZone.NotionalFPS = 0
                        Next
                    Case tpdxEnums.SystemType.sysNatVent
                        For Each member As sysNatVentMember In HVACSys.Members
                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            thisZone.NotionalFPS = 0
                        Next
                    Case tpdxEnums.SystemType.sysMechVent
                        For Each member As sysMechVentMember In HVACSys.Members
                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            ' Throws KeyNotFoundException when the zone GUID is missing from the
                            ' dictionary.
                            Dim G633Equip As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim G633Value As Double = 0

                            Dim FreshAirFan As compFan = member.FreshAirFan
                            Dim ExtractFan As compFan = member.ExtractFan
                            ' Both fans are sized to the zone's FARmax before any SFP is chosen,
                            ' whichever branch runs next.
                            FreshAirFan.FlowRate = thisZone.FARmax
                            ExtractFan.FlowRate = thisZone.FARmax

                            Dim FreshAirIsHeated As Boolean = False
                            Dim TypeExtractFan As tpdxEnums.ExtractFanType = Nothing
                            ' The SFP choice follows the system that TPDxSource holds for this
                            ' zone, not HVACSys. A mixed-mode source zone counts as heated fresh
                            ' air with a remote extract fan. For any other source type,
                            ' FreshAirIsHeated stays False and TypeExtractFan keeps the enum
                            ' default. If that default matches none of Local, Remote or None,
                            ' ExtractFan.SFP is left as it was.
                            Dim VentZoneObj As TPDx.Zone = TPDxSource.ZoneByGUID(member.Zone.GUID)
                            Select Case VentZoneObj.System.Type

                                Case tpdxEnums.SystemType.sysMechVent
                                    Dim mechVentSystem As TPDx.sysMechVent = VentZoneObj.System
                                    FreshAirIsHeated = mechVentSystem.FreshAirIsHeated
                                    TypeExtractFan = mechVentSystem.ExtractFanType

                                Case tpdxEnums.SystemType.sysMixedMode
                                    FreshAirIsHeated = True
                                    TypeExtractFan = tpdxEnums.ExtractFanType.Remote
                            End Select

                            ' In the heated case the fans sum to an SFP of 1.8. EQ4 receives 0.5
                            ' as its last argument, whereas the fancoil branches pass the member's
                            ' TerminalFan.SFP there. EQ4 and EQ5 are then combined by
                            ' NCMEquation3.
                            If FreshAirIsHeated Then
                                FreshAirFan.SFP = 1
                                ExtractFan.SFP = 0.8

                                ' G633Value is zero, so EQ12 always gets zero as its second
                                ' argument here. The fancoil branch passes the second dictionary's
                                ' value in that position.
                                Dim TA_CONDIT As Double = NCMEquation12(G633Equip, G633Value)  'EQ12
                                Dim TNET_CONDITFx1 As Double = NCMEquation4(thisZone.FARmax, FreshAirFan.SFP + ExtractFan.SFP, TA_CONDIT, 0.5) 'EQ4
                                Dim TNET_CONDITF As Double = NCMEquation5(thisZone.FARmax, TA_CONDIT, FreshAirFan.SFP + ExtractFan.SFP) 'EQ5
                                Dim NotionalFPS As Double = NCMEquation3(TNET_CONDITFx1, TNET_CONDITF) 'Equation 3
                                thisZone.NotionalFPS = NotionalFPS
                            Else
                                ' Unheated fresh air uses no terminal-fan term. Fan power is the
                                ' summed SFP times the flow.
                                FreshAirFan.SFP = 0.9

                                Select Case TypeExtractFan
                                    Case tpdxEnums.ExtractFanType.Local
                                        ExtractFan.SFP = 0.4
                                    Case tpdxEnums.ExtractFanType.Remote
                                        ExtractFan.SFP = 0.6
                                    Case tpdxEnums.ExtractFanType.None
                                        ExtractFan.SFP = 0
                                End Select

                                ' Example with FARmax 0.2: a Local extract gives (0.9+0.4)*0.2 =
                                ' 0.26, a Remote one gives 1.5*0.2 = 0.30, and None gives 0.9*0.2
                                ' = 0.18.
                                Dim NotionalFPS As Double = (FreshAirFan.SFP + ExtractFan.SFP) * thisZone.FARmax
                                thisZone.NotionalFPS = NotionalFPS
                            End If
                        Next
                    ' Local-extract zones take their flow rate from the matching member in the
                    ' current run's template, not from FARmax. The template must hold this zone
                    ' and a member for it.
                    Case tpdxEnums.SystemType.LocalExtract
                        For Each member As sysExtractOnlyMember In HVACSys.Members

                            Dim Uval_member As TPDx.sysExtractOnlyMember = Project.CurrentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(member.Zone.GUID).System.FindMemberByGUID(member.Zone.GUID)

                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            Dim G633 As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim SFP As Double = 0
                            member.ExtractFan.FlowRate = Uval_member.ExtractFan.FlowRate
                            ' A remote extract fan gets 0.6; anything else, including False, gets
                            ' 0.4.
                            If Uval_member.RemoteExtractFan = True Then
                                SFP = 0.6
                            Else
                                SFP = 0.4
                            End If
                            member.ExtractFan.SFP = SFP
                            ' Example: a remote fan with flow 0.15 gives 0.6*0.15 = 0.09.
                            Dim notionalFPS As Double = SFP * member.ExtractFan.FlowRate
                            thisZone.NotionalFPS = notionalFPS
                        Next
                    Case tpdxEnums.SystemType.sysFancoil
                        For Each member As sysFancoilMember In HVACSys.Members

                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            Dim G633 As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim G633c As Double = ZoneOccupDictC.Item(member.Zone.GUID)
                            ' The source model's system type for this zone overrides the member's
                            ' SFPs. Source types other than the two below keep whatever SFPs the
                            ' member already has.
                            Dim TZone As TPDx.Zone = TPDxSource.ZoneByGUID(member.Zone.GUID)

                            Select Case TZone.System.Type
                                ' A dehumidification source zeroes all three fans and both
                                ' exchanger efficiencies, so EQ4 and EQ5 then see a summed SFP of
                                ' zero.
                                Case tpdxEnums.SystemType.DehumidificationSystem
                                    member.FreshAirFan.SFP = 0
                                    member.TerminalFan.SFP = 0
                                    member.ExtractFan.SFP = 0

                                    member.Exchanger.SensibleEfficiency = 0
                                    member.Exchanger.LatentEfficiency = 0

                                Case tpdxEnums.SystemType.sysVRFMechVent
                                    ' VRF mechanical ventilation uses a 0.9 fresh-air fan and no
                                    ' terminal fan. The extract SFP follows the source system's
                                    ' extract fan type, as in the mechanical-vent branch.
                                    member.FreshAirFan.SFP = 0.9

                                    member.TerminalFan.SFP = 0

                                    Dim Uval_HVACSys As TPDx.sysVRFMechVent = TZone.System
                                    Select Case Uval_HVACSys.ExtractFanType
                                        Case tpdxEnums.ExtractFanType.Local
                                            member.ExtractFan.SFP = 0.4
                                        Case tpdxEnums.ExtractFanType.Remote
                                            member.ExtractFan.SFP = 0.6
                                        Case tpdxEnums.ExtractFanType.None
                                            member.ExtractFan.SFP = 0
                                    End Select
                            End Select

                            ' The EQ12 result feeds both EQ4 and EQ5 and also becomes the terminal
                            ' fan's flow rate below.
                            Dim TA_CONDIT As Double = NCMEquation12(G633, G633c) 'EQ12
                            Dim TNET_CONDITFx1 As Double = NCMEquation4(thisZone.FARmax, member.FreshAirFan.SFP + member.ExtractFan.SFP, TA_CONDIT, member.TerminalFan.SFP) 'EQ4
                            Dim TNET_CONDITF As Double = NCMEquation5(thisZone.FARmax, TA_CONDIT, member.FreshAirFan.SFP + member.ExtractFan.SFP) 'EQ5
                            Dim NotionalFPS As Double = NCMEquation3(TNET_CONDITFx1, TNET_CONDITF) 'Equation 3
                            thisZone.NotionalFPS = NotionalFPS

                            ' Flows are set after the fan power is computed. The equations read
                            ' FARmax and SFP directly, not these FlowRate values, so this order
                            ' does not change NotionalFPS.
                            member.FreshAirFan.FlowRate = thisZone.FARmax
                            member.ExtractFan.FlowRate = thisZone.FARmax
                            member.TerminalFan.FlowRate = TA_CONDIT
                        Next
                    ' Heating-only fancoils pass zero as the second EQ12 argument and keep the
                    ' member's existing SFPs, because no source-system override is applied.
                    Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                        For Each member As sysFancoilHeatingOnlyMember In HVACSys.Members

                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            Dim G633 As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim G633c As Double = 0
                            Dim TA_CONDIT As Double = NCMEquation12(G633, G633c) 'EQ12
                            Dim TNET_CONDITFx1 As Double = NCMEquation4(thisZone.FARmax, member.FreshAirFan.SFP + member.ExtractFan.SFP, TA_CONDIT, member.TerminalFan.SFP) 'EQ4
                            Dim TNET_CONDITF As Double = NCMEquation5(thisZone.FARmax, TA_CONDIT, member.FreshAirFan.SFP + member.ExtractFan.SFP) 'EQ5
                            Dim NotionalFPS As Double = NCMEquation3(TNET_CONDITFx1, TNET_CONDITF) 'Equation 3
                            thisZone.NotionalFPS = NotionalFPS

                            member.FreshAirFan.FlowRate = thisZone.FARmax
                            member.ExtractFan.FlowRate = thisZone.FARmax
                            member.TerminalFan.FlowRate = TA_CONDIT
                        Next

                    ' Mixed-mode members read both dictionaries and use their existing SFPs
                    ' unchanged.
                    Case tpdxEnums.SystemType.sysMixedMode
                        For Each member As sysMixedModeMember In HVACSys.Members

                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            Dim G633 As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim G633c As Double = ZoneOccupDictC.Item(member.Zone.GUID)
                            Dim TA_CONDIT As Double = NCMEquation12(G633, G633c) 'EQ12
                            Dim TNET_CONDITFx1 As Double = NCMEquation4(thisZone.FARmax, member.FreshAirFan.SFP + member.ExtractFan.SFP, TA_CONDIT, member.TerminalFan.SFP) 'EQ4
                            Dim TNET_CONDITF As Double = NCMEquation5(thisZone.FARmax, TA_CONDIT, member.FreshAirFan.SFP + member.ExtractFan.SFP) 'EQ5
                            Dim NotionalFPS As Double = NCMEquation3(TNET_CONDITFx1, TNET_CONDITF) 'Equation 3
                            thisZone.NotionalFPS = NotionalFPS

                            member.FreshAirFan.FlowRate = thisZone.FARmax
                            member.ExtractFan.FlowRate = thisZone.FARmax
                            member.TerminalFan.FlowRate = TA_CONDIT
                        Next
                End Select
            End If
        Next

        'set boiler setpoint to 71 celsius
        For Each cct As BaseCircuit In tpdxModel.Plantroom.Circuits

            ' The cancel check runs before each circuit, so boilers earlier in the collection may
            ' already carry the new setpoint.
            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    Exit Sub
                End If
            End If

            ' Null circuits are skipped.
            If cct Is Nothing = False Then
                Select Case cct.Type
                    ' HeatExchanger, DirectExpansion and Abs circuits fall into empty cases, so
                    ' they are left unchanged, as are any circuit types not listed.
                    Case tpdxEnums.CircuitType.HeatExchanger
                    Case tpdxEnums.CircuitType.DirectExpansion
                    Case tpdxEnums.CircuitType.Abs
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        Dim cctHeating As hcircOneBoiler = cct
                        cctHeating.Boiler.Setpoint = 71

                    ' Tank circuits reach their boiler through HeatingCircuit, which is cast to
                    ' hcircOneBoiler.
                    Case tpdxEnums.CircuitType.HD_BoilerTank 'Boiler Tank
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoilerTank).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW 'Boiler Single Tank SHW
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoiler1TankSHW).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW 'Boiler Twin Tank SHW
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoiler2TankSHW).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    ' CHP circuits set the heat exchanger setpoint as well as the boiler setpoint,
                    ' so both heat sources share the same value.
                    Case tpdxEnums.CircuitType.HD_BoilerCHP 'CHP
                        Dim cctCHP As hdcircBoilerCHP = cct
                        cctCHP.HeatingCircuit.Boiler.Setpoint = 71
                        cctCHP.HeatingCircuit.HeatExchanger.Setpoint = 71

                    Case tpdxEnums.CircuitType.HDC_CHP
                        ' On this circuit type the heating side is an hcircBoilerCHPPort, reached
                        ' through the trigeneration circuit.
                        Dim cctCHP As trigenCHPAbs = cct
                        Dim hcct As hcircBoilerCHPPort = cctCHP.HeatingCircuit

                        hcct.Boiler.Setpoint = 71
                        hcct.HeatExchanger.Setpoint = 71
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles only fancoil systems. ReferenceFPS is set to zero for each of their zones, and the
    ''' fresh-air, extract and terminal fan flows are sized the same way as in the notional routine.
    ''' Zones in other system types keep their ReferenceFPS. The same dictionary key rules apply.
    ''' </summary>
    Private Sub SizeFlowRatesReference(ByVal tpdxModel As TPDx.Model, Optional ByVal bgw As BackgroundWorker = Nothing)
        Dim DictObj As New DictionaryGenObj
        DictObj.GenerateDictionaries(tpdxModel, bgw)

        If Not bgw Is Nothing Then
            If bgw.CancellationPending Then
                Exit Sub
            End If
        End If

        'Get zone occupancy dictionary.
        Dim ZoneOccupDict As Dictionary(Of String, Double) = DictObj.GetPSHDict
        Dim ZoneOccupDictC As Dictionary(Of String, Double) = DictObj.GetPSCDict
        Dim ZoneG490Dict As Object = DictObj.GetPGHDict
        Dim ZoneG490DictC As Object = DictObj.GetPGCDict

        For Each HVACSys As HVACSystem In tpdxModel.Systems
            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    Exit Sub
                End If
            End If

            If Not HVACSys Is Nothing Then
                Select Case HVACSys.Type
                    Case tpdxEnums.SystemType.sysFancoil
                        For Each member As sysFancoilMember In HVACSys.Members

                            Dim thisZone As Zone = Me.GetZoneByGUID(member.Zone.GUID)
                            ' Both lookups throw KeyNotFoundException when the zone GUID is
                            ' absent.
                            Dim G633 As Double = ZoneOccupDict.Item(member.Zone.GUID)
                            Dim G633c As Double = ZoneOccupDictC.Item(member.Zone.GUID)
                            Dim TA_CONDIT As Double = NCMEquation12(G633, G633c) 'EQ12
                            Dim TNET_CONDITFx1 As Double = NCMEquation4(thisZone.FARmax, member.FreshAirFan.SFP + member.ExtractFan.SFP, TA_CONDIT, member.TerminalFan.SFP) 'EQ4
                            Dim TNET_CONDITF As Double = NCMEquation5(thisZone.FARmax, TA_CONDIT, member.FreshAirFan.SFP + member.ExtractFan.SFP) 'EQ5
                            Dim NotionalFPS As Double = 0
                            thisZone.ReferenceFPS = NotionalFPS

                            member.FreshAirFan.FlowRate = thisZone.FARmax
                            member.ExtractFan.FlowRate = thisZone.FARmax
                            ' The terminal fan flow is the EQ12 result, matching the notional
                            ' fancoil branch.
                            member.TerminalFan.FlowRate = TA_CONDIT

                        Next
                End Select
            End If
        Next

        'set boiler setpoint to 71 celsius
        For Each cct As BaseCircuit In tpdxModel.Plantroom.Circuits
            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    Exit Sub
                End If
            End If

            ' The boiler setpoint logic below is identical to the notional routine, so any change
            ' must be made in both places.
            If cct Is Nothing = False Then
                Select Case cct.Type
                    Case tpdxEnums.CircuitType.HeatExchanger
                    Case tpdxEnums.CircuitType.DirectExpansion
                    Case tpdxEnums.CircuitType.Abs
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        Dim cctHeating As hcircOneBoiler = cct
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_BoilerTank 'Boiler Tank
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoilerTank).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW 'Boiler Single Tank SHW
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoiler1TankSHW).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW 'Boiler Twin Tank SHW
                        Dim cctHeating As hcircOneBoiler = CType(cct, hdcircBoiler2TankSHW).HeatingCircuit
                        cctHeating.Boiler.Setpoint = 71

                    Case tpdxEnums.CircuitType.HD_BoilerCHP 'CHP
                        Dim cctCHP As hdcircBoilerCHP = cct
                        cctCHP.HeatingCircuit.Boiler.Setpoint = 71
                        cctCHP.HeatingCircuit.HeatExchanger.Setpoint = 71

                    Case tpdxEnums.CircuitType.HDC_CHP
                        Dim cctCHP As trigenCHPAbs = cct
                        Dim hcct As hcircBoilerCHPPort = cctCHP.HeatingCircuit

                        hcct.Boiler.Setpoint = 71
                        hcct.HeatExchanger.Setpoint = 71
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds two new design conditions on every call, so calling it twice on one model adds
    ''' duplicates. Heating-side components are bound to the heating-day condition and cooling-side
    ''' components to the cooling-day one.
    ''' </summary>
    Private Sub SetupActualCoilSizing(ByVal tpdxModel As TPDx.Model)
        Dim dcCooling As New TPDx.DesignCondition(tpdxEnums.DesignConditionType.CoolingDay, "Summer", 2905, 6552)
        tpdxModel.Plantroom.DesignConditions.Add(dcCooling)
        Dim dcNCM As New TPDx.DesignCondition(tpdxEnums.DesignConditionType.HeatingDay, "NCM Design Day", 1, 24)
        tpdxModel.Plantroom.DesignConditions.Add(dcNCM)

        ' Plant components are scanned circuit by circuit. Abs, CuFa, Pipe and DX components fall
        ' into empty cases and keep their current design condition.
        For Each cct In tpdxModel.Plantroom.Circuits
            For Each cp In cct.Components
                Select Case cp.ComponentType
                    Case TPDx.tpdxEnums.ComponentType.Abs
                    Case TPDx.tpdxEnums.ComponentType.Boiler
                        CType(cp, TPDx.compBoiler).DesignCondition = dcNCM
                    Case TPDx.tpdxEnums.ComponentType.Chiller
                        CType(cp, TPDx.compChiller).DesignCondition = dcCooling
                    Case TPDx.tpdxEnums.ComponentType.CuFa
                    Case TPDx.tpdxEnums.ComponentType.Pipe
                    Case TPDx.tpdxEnums.ComponentType.DX
                    Case TPDx.tpdxEnums.ComponentType.AbsChiller
                        CType(cp, TPDx.compAbsChiller).DesignCondition = dcCooling
                    Case TPDx.tpdxEnums.ComponentType.CHP
                        Dim comp As TPDx.compCHP = cp
                        ' A CHP unit sized by the User method is bound to the cooling day; every
                        ' other size method uses the heating day.
                        If comp.SizeMethod = TPDx.tpdxEnums.CHPSizeMethod.User Then
                            comp.DesignCondition = dcCooling
                        Else
                            comp.DesignCondition = dcNCM
                        End If
                End Select
            Next
        Next

        ' Components are scanned at both system level and member level. DirectElectric and
        ' Radiator components are both treated as compZoneHeating.
        For Each HVACSys In tpdxModel.Systems
            If Not HVACSys Is Nothing Then
                With HVACSys
                    For Each cp In .Components
                        Select Case cp.ComponentType
                            Case tpdxEnums.ComponentType.CoolCoil
                                CType(cp, compCoolCoil).DesignCondition = dcCooling
                            Case tpdxEnums.ComponentType.HeatCoil
                                CType(cp, compHeatCoil).DesignCondition = dcNCM
                            Case tpdxEnums.ComponentType.DirectElectric, tpdxEnums.ComponentType.Radiator
                                CType(cp, compZoneHeating).DesignCondition = dcNCM
                        End Select
                    Next

                    For Each member In .Members
                        For Each cp In member.Components
                            Select Case cp.ComponentType
                                Case tpdxEnums.ComponentType.CoolCoil
                                    CType(cp, compCoolCoil).DesignCondition = dcCooling
                                Case tpdxEnums.ComponentType.HeatCoil
                                    CType(cp, compHeatCoil).DesignCondition = dcNCM
                                Case tpdxEnums.ComponentType.DirectElectric, tpdxEnums.ComponentType.Radiator
                                    CType(cp, compZoneHeating).DesignCondition = dcNCM
                            End Select
                        Next
                    Next
                End With
            End If
        Next

        ' Only PV renewables get a design condition; other renewable types are left unchanged.
        For Each i In tpdxModel.Plantroom.Renewables
            If i.Type = tpdxEnums.RenewableType.PV Then
                CType(i, TPDx.PVPanel).DesignCondition = dcCooling
            End If
        Next

    End Sub

    Partial Private Class NotionalGenerationObj
        Private tbdBuilding As TBD.Building
        Private DataObj As Object
        Private BGWObj As BackgroundWorker
        Private Project As Project
        ''' <summary>
        ''' Stores the handle passed to the constructor unchanged.
        ''' </summary>
        Private MsgHandle As Integer
        ''' <summary>
        ''' Holds Nothing when the constructor is called without a document.
        ''' </summary>
        Private liveT3DDoc As TAS3D.T3DDocument = Nothing

        ''' <summary>
        ''' Only stores its arguments. No generation work happens until Run is called.
        ''' </summary>
        Public Sub New(ByVal data As Object, ByVal bgw As BackgroundWorker, ByVal proj As Project, ByVal handle As Integer, Optional ByVal _t3dDoc As TAS3D.T3DDocument = Nothing)
            DataObj = data
            BGWObj = bgw
            Me.Project = proj
            MsgHandle = handle
            liveT3DDoc = _t3dDoc
        End Sub

        ''' <summary>
        ''' Passes the stored data object and worker to GenerateNotional and returns its Boolean
        ''' result unchanged.
        ''' </summary>
        Public Function Run() As Boolean
            Return Me.GenerateNotional(DataObj, BGWObj)
        End Function
    End Class

#End Region

End Class
