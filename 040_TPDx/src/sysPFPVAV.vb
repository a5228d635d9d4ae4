' Models an air system with one central air handler (fresh-air and extract fans, heat recovery
' exchanger, mixing optimiser, optional preheat, heating and cooling coils) serving a set of
' zones. Each zone gets a sysPFPVAVMember holding its own damper, radiator and terminal fan. The
' Zones setter and AddZone keep zones and members in step, and InitComponents must run again
' whenever a component object is replaced. Export chooses one of two builders by launch client;
' each lays out the plant network, wires controllers and sensors, attaches them to every calendar
' day type, then fills a component group with one damper and zone per member. Clone, the
' property-transfer pair and Serialise move the same component set between systems, stores and
' XML.
Option Explicit On
Imports TPD

Public Class sysPFPVAV
    Inherits HVACSystem


    ''' <summary>
    ''' Builds the default central components, then InitComponents puts them in the Components list.
    ''' The field initializers below run right after MyBase.New and before this body, so the
    ''' assignments here are not reset to Nothing. No preheat coil is made here; the PreHeatCoil
    ''' getter creates one the first time InitComponents reads it.
    ''' </summary>
    Sub New()
        MyBase.New()

        ExchangerField = New compExchanger()
        ' Both fans get the same owner and flag arguments; only their SFP defaults and names
        ' differ, 1.2 for supply and 0.9 for extract.
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)

        ' Display names come from the resource manager, so they follow the current UI culture at
        ' construction time.
        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")

        ' Sized fan types make the exporters mark supply fan, return fan and optimiser design
        ' flows as sized instead of copying a fixed rate.
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized

        InitComponents()
    End Sub

    ''' <summary>
    ''' Backing fields for the central components. The public properties set them with no side
    ''' effects, so after a replacement Components still holds the old object until InitComponents
    ''' runs again.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    ''' <summary>
    ''' Stays Nothing until the PreHeatCoil getter or Serialise creates one, so code in this class
    ''' that needs the coil reads it through the property.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing

    ''' <summary>
    ''' Resource lookup used for every label and format string, including the two ASHRAE names that
    ''' TypeStr is compared against during export.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Fixed system identifier. The exporters compare Type with sysBaseline6 to choose a DX cooling
    ''' coil; with the value returned here that branch applies only to a derived class that reports
    ''' sysBaseline6.
    ''' </summary>
    <OurCategory("LBL_System"), ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysPFPVAV
        End Get
    End Property

    ''' <summary>
    ''' Localized display name; it prefixes the exported system name and is matched against the
    ''' ASHRAE system 6 and 8 names to tag the exported system.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_PFPVAV")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the Components list from the current fields in a fixed order, preheat first and
    ''' cooling coil last, and marks both main coils as having setpoints before handing over to the
    ''' base class. The constructor, Clone and Serialise all call it after fields change.
    ''' </summary>
    Public Overrides Sub InitComponents()
        ' Clearing first means repeated calls never leave duplicate or stale entries.
        Components.Clear()
        ' Reading the property rather than PreHeatCoilField creates the coil on first use, so
        ' Nothing is never added for it.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)

        'Set intrinsic linkages
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True

        ' The base call comes after the list and setpoint flags are in place.
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Adds nothing to the base behaviour for any init type.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        MyBase.InitSpecial(type)

    End Sub

    ''' <summary>
    ''' Plain accessor pair; setting a new fan does not refresh Components or carry over SFP, flow
    ''' or name from the fan it replaces.
    ''' </summary>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal Value As compFan)
            ExtractFanField = Value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal Value As compFan)
            FreshAirFanField = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates a default preheat coil on the first read so callers never receive Nothing; assigning
    ''' Nothing is accepted, but the next read replaces it with a fresh default.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat()
            End If
            Return PreHeatCoilField
        End Get
        Set(ByVal Value As compPreHeat)
            PreHeatCoilField = Value
        End Set
    End Property

    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compExchanger)
            ExchangerField = Value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(ByVal Value As compOptimiser)
            OptimiserField = Value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal Value As compHeatCoil)
            HeatingCoilField = Value
        End Set
    End Property

    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal Value As compCoolCoil)
            CoolingCoilField = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored collection. The setter hands the new list to the base class,
    ''' then reconciles Members so members of dropped zones are removed and every listed zone has a
    ''' member.
    ''' </summary>
    <OurCategory("LBL_System"), ComponentModel.Browsable(False)> _
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As System.Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = Value

            'Ensure that we tidy off any members for zones that are taken off
            Dim i As Integer
            Dim j As Integer
            Dim me_mem As sysPFPVAVMember
            Dim cur_z As Zone
            ' Walks Members backwards so removing an entry does not shift positions still to be
            ' visited; with three members, removing index 2 leaves indexes 1 and 0 in place for
            ' the next steps.
            For i = Members.Count - 1 To 0 Step -1
                me_mem = Members(i)
                ' Decided by Zones.Contains on the list just assigned, so a member survives only
                ' when its zone object is in the new collection.
                If Not Zones.Contains(me_mem.Zone) Then
                    Members.Remove(me_mem)
                End If
            Next i

            'Now we need to add any new zones into the members list
            For i = Zones.Count - 1 To 0 Step -1
                ' Every zone in the new list, old or new, is pointed back at this system; only
                ' zones with no member get one.
                cur_z = Zones.Item(i)

                cur_z.System = Me
                'If we're already in the Zones collection, then work out if we need to add it into the members
                Dim found As Boolean = False
                ' Uses reference identity (Is), so a member tied to a different Zone object with
                ' the same data does not count as a match.
                For j = 0 To Members.Count - 1
                    If Members.Item(j).Zone Is cur_z Then
                        found = True
                        Exit For
                    End If
                Next j

                If Not found Then
                    Dim me_new As New sysPFPVAVMember(Me)
                    me_new.Zone = cur_z
                    ' Members created here start with a terminal fan flow of 8 air changes per
                    ' hour, the same value AddZone gives the very first member; later members
                    ' added by AddZone copy the first member instead.
                    me_new.TerminalFan.FlowRateACH = 8
                    Members.Add(me_new)
                End If
            Next i

        End Set
    End Property

    ''' <summary>
    ''' Adds one zone if it is not already listed; a zone already in Zones is ignored entirely, even
    ''' when it has no member. Unlike the Zones setter, a new member copies its description and
    ''' cloned damper, radiator and terminal fan from the first existing member, so added zones
    ''' inherit the current terminal settings.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As TPDx.Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)

            ' The zone is pointed at this system before its member is built.
            _zone.System = Me
            'If we're already in the Zones collection, then work out if we need to add it into the members
            Dim found As Boolean = False
            ' Same identity search as in the Zones setter; a member can already exist for a zone
            ' that was not in Zones.
            For j As Integer = 0 To Members.Count - 1
                If Members.Item(j).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next j

            If Not found Then
                Dim me_new As New sysPFPVAVMember(Me)
                me_new.Zone = _zone
                ' With no members yet there is nothing to copy, so the else branch uses the 8 air
                ' changes per hour default.
                If Members.Count > 0 Then
                    ' Members.First is the template for every zone added this way, so its settings
                    ' spread to all later zones.
                    Dim me_mmb As sysPFPVAVMember = Members.First
                    me_new.Description = me_mmb.Description
                    ' Clones get this system as owner and Nothing for the three mapping arguments;
                    ' the lines after then assign the first member's heating group and electrical
                    ' group objects directly, so members share those group objects.
                    me_new.Radiator = me_mmb.Radiator.Clone(Me, Nothing, Nothing, Nothing)
                    me_new.Damper = me_mmb.Damper.Clone(Me, Nothing, Nothing, Nothing)
                    me_new.TerminalFan = me_mmb.TerminalFan.Clone(Me, Nothing, Nothing, Nothing)
                    If me_mmb.Radiator.HeatingGroup IsNot Nothing Then
                        me_new.Radiator.HeatingGroup = me_mmb.Radiator.HeatingGroup
                    End If
                    If me_mmb.TerminalFan.ElecGroup IsNot Nothing Then
                        me_new.TerminalFan.ElecGroup = me_mmb.TerminalFan.ElecGroup
                    End If
                    ' Runs after the radiator, damper and terminal fan were replaced, as Clone
                    ' also does for members.
                    me_new.InitComponents()
                    me_new.Zone.System = Me
                Else
                    me_new.TerminalFan.FlowRateACH = 8
                End If

                Members.Add(me_new)
            End If
        End If
    End Sub

    ''' <summary>
    ''' UKBRStudio gets ExportUKBR and every other client ExportTraditional. Both add a new system
    ''' to the given plant room and copy its GUID into this system.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportTraditional(doc, plant)
        End If
    End Sub

    ''' <summary>
    ''' Builds the network for the UKBRStudio client: no return damper and no pressure control; fans
    ''' follow zone heating and cooling load signals, and coils follow both supply air temperature
    ''' and zone load. It writes ExtractFan.FlowRate and Optimiser.MaxFreshAir on this model first,
    ''' so every export changes those two values.
    ''' </summary>
    Sub ExportUKBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        ' Extract flow and the optimiser's maximum fresh air are tied to the supply fan flow; a
        ' supply flow of 2.0 gives 2.0 to both before their Export calls read them.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        Dim TSys As TPD.System
        Dim TFreshAirJunc As TPD.Junction
        Dim TOutJunc As TPD.Junction
        Dim TFromZoneJunct As TPD.Junction
        Dim THeatRecov As TPD.Exchanger
        Dim TSupplyFan As TPD.Fan
        Dim TReturnFan As TPD.Fan
        Dim TZone As TPD.SystemZone
        Dim TDamper As TPD.Damper
        Dim TOptimiser As TPD.Optimiser
        Dim THeatCoil As TPD.HeatingCoil
        Dim TCoolCoil As TPD.CoolingCoil
        Dim TDXCoil As TPD.DXCoil

        'Work out the boundaries for the setpoints from the control temps of all zones
        Dim minheat As Double = 150.0#
        ' minheat ends as the lowest UpperLimit and maxheat as the highest LowerLimit over all
        ' zones; zones limited 20 to 24 and 21 to 26 give minheat 24 and maxheat 21. With no zones
        ' the starting values 150 and -50 remain.
        Dim maxheat As Double = -50.0#
        For Each z As Zone In Zones
            If z.UpperLimit < minheat Then
                minheat = z.UpperLimit
            End If
            If z.LowerLimit > maxheat Then
                maxheat = z.LowerLimit
            End If
        Next z

        TSys = plant.AddSystem
        ' The model's GUID is overwritten with the new TPD system's GUID on each export.
        Me.GUID = TSys.GUID
        ' Writes the ASHRAE system number into the energy centre data store under a key built from
        ' the system GUID, only when TypeStr equals one of the two localized ASHRAE names;
        ' otherwise no entry is written.
        Select Case TypeStr
            Case rm.GetString("LBL_ASHRAESys6FullName")
                TSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & TSys.GUID, 6)
            Case rm.GetString("LBL_ASHRAESys8FullName")
                TSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & TSys.GUID, 8)
        End Select

        ' Only one of the two cooling coil variables is assigned below, chosen by Type; the other
        ' stays Nothing, so every later use repeats the same Type test.
        TCoolCoil = Nothing
        TDXCoil = Nothing

        TSys.Name = TypeStr & " - " & Name

        TFreshAirJunc = TSys.AddJunction
        TOutJunc = TSys.AddJunction
        ' Each component Export receives the TPD system and True and returns the TPD object that
        ' ducts, positions and controllers refer to afterwards.
        THeatRecov = Exchanger.Export(TSys, True)
        TSupplyFan = FreshAirFan.Export(TSys, True)
        TReturnFan = ExtractFan.Export(TSys, True)
        TDamper = TSys.AddDamper
        TZone = TSys.AddSystemZone

        TOptimiser = Optimiser.Export(TSys, True)
        TFromZoneJunct = TSys.AddJunction
        THeatCoil = HeatingCoil.Export(TSys, True)
        ' Type selects a DX coil or a chilled cooling coil; positions, ducts and the cooling
        ' controller arc all branch the same way.
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TDXCoil = CoolingCoil.ExportDXCoolingCoil(TSys, True)
        Else
            TCoolCoil = CoolingCoil.Export(TSys, True)
        End If

        ' Schematic coordinates; the duct nodes and controller positions below are placed to match
        ' this arrangement.
        TFreshAirJunc.SetPosition(100, 110)
        TOutJunc.SetPosition(100, 190)
        THeatRecov.SetPosition(160, 100)
        TOptimiser.SetPosition(240, 100)
        THeatCoil.SetPosition(350, 100)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TDXCoil.SetPosition(310, 100)
        Else
            TCoolCoil.SetPosition(310, 100)
        End If

        TSupplyFan.SetPosition(390, 100)
        TReturnFan.SetPosition(380, 240)
        TDamper.SetPosition(530, 90)
        TZone.SetPosition(630, 80)
        TFromZoneJunct.SetPosition(240, 200)

        ' Return fan, outlet junction and return junction are turned to suit the return path drawn
        ' beneath the supply path.
        TReturnFan.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        TOutJunc.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        TFromZoneJunct.SetDirection(TPD.tpdDirection.tpdDirectionLeft)

        'Main Flow
        Dim TEnterDuct As TPD.Duct
        ' Air path: fresh-air junction, optional preheat, exchanger port 1, optimiser port 1,
        ' cooling coil, heating coil, supply fan, damper, zone. Return air runs zone, return fan,
        ' return junction, then splits to exchanger port 2 and optimiser port 2, and exchanger
        ' port 2 leads on to the outlet junction.
        If PreHeatCoil.Enabled Then
            Dim TPreHeatCoil As TPD.HeatingCoil = PreHeatCoil.Export(TSys, True)
            TPreHeatCoil.SetPosition(130, 100)
            ' TEnterDuct is the first duct after the fresh-air junction in both branches; the
            ' ASHRAE high-limit controller senses it.
            TEnterDuct = TSys.AddDuct(TFreshAirJunc, 1, TPreHeatCoil, 1)
            TSys.AddDuct(TPreHeatCoil, 1, THeatRecov, 1)
        Else
            TEnterDuct = TSys.AddDuct(TFreshAirJunc, 1, THeatRecov, 1)
        End If
        TSys.AddDuct(THeatRecov, 1, TOptimiser, 1)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TSys.AddDuct(TOptimiser, 1, TDXCoil, 1)
            TSys.AddDuct(TDXCoil, 1, THeatCoil, 1)
        Else
            TSys.AddDuct(TOptimiser, 1, TCoolCoil, 1)
            TSys.AddDuct(TCoolCoil, 1, THeatCoil, 1)
        End If
        ' TSupplyDuct (heating coil to supply fan) and TSupToVav (supply fan to damper) are kept
        ' because sensors attach to them later.
        Dim TSupplyDuct As TPD.Duct = TSys.AddDuct(THeatCoil, 1, TSupplyFan, 1)
        Dim TSupToVav As TPD.Duct = TSys.AddDuct(TSupplyFan, 1, TDamper, 1)
        TSys.AddDuct(TDamper, 1, TZone, 1)
        Dim TreturnDuct As TPD.Duct = TSys.AddDuct(TZone, 1, TReturnFan, 1)
        TreturnDuct.AddNode(680, 110)
        TreturnDuct.AddNode(680, 260)
        ' TToMixtureBox is kept for the ASHRAE return air pass-through sensor.
        Dim TToMixtureBox As TPD.Duct = TSys.AddDuct(TReturnFan, 1, TFromZoneJunct, 1)
        TToMixtureBox.AddNode(250, 250)
        ' The exchanger's second port and the optimiser's second port both draw from the same
        ' return junction.
        TSys.AddDuct(TFromZoneJunct, 1, THeatRecov, 2)
        TSys.AddDuct(TFromZoneJunct, 1, TOptimiser, 2)
        TSys.AddDuct(THeatRecov, 2, TOutJunc, 1)

        'Need to add the controllers to define the operation of the coils

        Dim THeatSetbackMin As TPD.Controller
        ' Three chains are built: heating coil, cooling coil and fan speed, each headed by a
        ' combining controller that acts on the component and takes inputs from the controllers
        ' chained to it.
        Dim THeatSetback As TPD.Controller
        Dim THeatCombiner As TPD.Controller
        Dim THeatGroupCtrl As TPD.Controller

        Dim TCoolSetbackMin As TPD.Controller
        Dim TCoolSetback As TPD.Controller
        Dim TCoolCombiner As TPD.Controller
        Dim TCoolGroupCtrl As TPD.Controller

        Dim TFlowTerminalHeatCombiner As TPD.Controller
        Dim TFlowTerminalHeatControl As TPD.Controller
        Dim TFlowTerminalCoolGradientControl As TPD.Controller

        Dim TFlowTerminalCoolGroupControl As TPD.Controller

        Dim TFlowTerminalControl As TPD.Controller
        Dim TExtraCoolVSPeedControl As TPD.Controller


        ' Each controller is created on the system and given a localized label; the label only
        ' names it, while the control type set further down decides how it behaves.
        THeatSetbackMin = TSys.AddController
        THeatSetbackMin.Name = rm.GetString("LBL_HeatMin")
        THeatSetback = TSys.AddController
        THeatSetback.Name = rm.GetString("LBL_HeatTemp")
        THeatCombiner = TSys.AddController
        THeatCombiner.Name = rm.GetString("LBL_HeatGroupCombiner")
        THeatGroupCtrl = TSys.AddController
        THeatGroupCtrl.Name = rm.GetString("LBL_HeatGroup")

        TCoolSetbackMin = TSys.AddController
        TCoolSetbackMin.Name = rm.GetString("LBL_CoolMin")
        TCoolSetback = TSys.AddController
        TCoolSetback.Name = rm.GetString("LBL_CoolTemp")
        TCoolCombiner = TSys.AddController
        TCoolCombiner.Name = rm.GetString("LBL_CoolGroupCombiner")
        TCoolGroupCtrl = TSys.AddController
        TCoolGroupCtrl.Name = rm.GetString("LBL_CoolGroup")

        TFlowTerminalControl = TSys.AddController
        TFlowTerminalControl.Name = rm.GetString("LBL_FanCombiner")
        TFlowTerminalHeatCombiner = TSys.AddController
        TFlowTerminalHeatCombiner.Name = rm.GetString("LBL_FanHeatCombiner")
        TExtraCoolVSPeedControl = TSys.AddController
        TExtraCoolVSPeedControl.Name = rm.GetString("LBL_FanCoolCombiner")
        TFlowTerminalHeatControl = TSys.AddController
        TFlowTerminalHeatControl.Name = rm.GetString("LBL_FanHeatGroup")
        TFlowTerminalCoolGroupControl = TSys.AddController
        TFlowTerminalCoolGroupControl.Name = rm.GetString("LBL_FanCoolGroup")
        TFlowTerminalCoolGradientControl = TSys.AddController
        TFlowTerminalCoolGradientControl.Name = rm.GetString("LBL_PassThrough")

        THeatSetbackMin.SetPosition(350, 150)
        THeatSetback.SetPosition(420, 150)
        THeatCombiner.SetPosition(370, 180)
        THeatGroupCtrl.SetPosition(540, 160)

        TCoolSetbackMin.SetPosition(310, 150)
        TCoolSetback.SetPosition(460, 150)
        TCoolCombiner.SetPosition(330, 180)
        TCoolGroupCtrl.SetPosition(570, 180)

        TFlowTerminalControl.SetPosition(430, 200)
        TFlowTerminalHeatCombiner.SetPosition(460, 200)
        TExtraCoolVSPeedControl.SetPosition(460, 220)
        TFlowTerminalHeatControl.SetPosition(600, 200)
        TFlowTerminalCoolGroupControl.SetPosition(570, 220)

        TFlowTerminalCoolGradientControl.SetPosition(320, 30)

        'First connect the controllers to the various fans etc.

        Dim ControlArc As TPD.ControlArc
        ' Heating chain: THeatSetbackMin acts on the heating coil and combines THeatSetback
        ' (supply air temperature) with THeatCombiner, which passes on THeatGroupCtrl (zone
        ' heating load). Both combiners are Min type.
        ControlArc = THeatSetbackMin.AddControlArc(THeatCoil)
        ControlArc.AddNode(360, 160)
        THeatSetbackMin.AddChainArc(THeatSetback).AddNode(360, 160)


        ControlArc = THeatSetbackMin.AddChainArc(THeatCombiner)
        ControlArc.AddNode(360, 190)
        ControlArc.AddNode(360, 170)

        '.. and onto the existing group controller
        ControlArc = THeatCombiner.AddChainArc(THeatGroupCtrl)
        ControlArc.AddNode(530, 170)
        ControlArc.AddNode(530, 190)
        ControlArc.AddNode(380, 190)

        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            ' Cooling chain mirrors the heating one on whichever cooling coil was created, but
            ' TCoolCombiner is Max type where its heating counterpart is Min.
            ControlArc = TCoolSetbackMin.AddControlArc(TDXCoil)
        Else
            ControlArc = TCoolSetbackMin.AddControlArc(TCoolCoil)
        End If
        ControlArc.AddNode(320, 160)
        TCoolSetbackMin.AddChainArc(TCoolSetback).AddNode(320, 160)
        ControlArc = TCoolSetbackMin.AddChainArc(TCoolCombiner)
        ControlArc.AddNode(320, 190)
        ControlArc.AddNode(320, 170)
        TCoolCombiner.AddChainArc(TCoolGroupCtrl).AddNode(340, 190)

        ' Fan chain: TFlowTerminalControl drives both supply and return fans, so extract follows
        ' supply. It takes the larger of the heating branch (Min combiner over zone heating load)
        ' and the cooling branch (Max combiner over zone cooling load).
        ControlArc = TFlowTerminalControl.AddControlArc(TSupplyFan)
        ControlArc.AddNode(410, 210)

        ControlArc = TFlowTerminalControl.AddControlArc(TReturnFan)
        ControlArc.AddNode(420, 210)

        TFlowTerminalControl.AddChainArc(TFlowTerminalHeatCombiner)
        TFlowTerminalControl.AddChainArc(TExtraCoolVSPeedControl)


        ControlArc = TFlowTerminalHeatCombiner.AddChainArc(TFlowTerminalHeatControl)
        ControlArc.AddNode(470, 210)

        ControlArc = TExtraCoolVSPeedControl.AddChainArc(TFlowTerminalCoolGroupControl)
        ControlArc.AddNode(470, 230)


        ' A pass-through controller reading the supply duct drives the exchanger.
        TFlowTerminalCoolGradientControl.AddControlArc(THeatRecov).AddNode(180, 40)

        'Sensor links
        Dim THeatGroupSensor As TPD.SensorArc = THeatGroupCtrl.AddSensorArcToComponent(TZone, 1)
        ' Group and fan sensors attach to port 1 of the template zone; the two setback sensors
        ' read the supply-to-damper duct, downstream of both coils and the supply fan.
        THeatGroupSensor.AddNode(645, 170)
        Dim THeatSetbackSensor As TPD.SensorArc = THeatSetback.AddSensorArc(TSupToVav)
        THeatSetbackSensor.AddNode(490, 160)
        Dim TCoolGroupSensor As TPD.SensorArc = TCoolGroupCtrl.AddSensorArcToComponent(TZone, 1)
        TCoolGroupSensor.AddNode(645, 190)
        Dim TCoolSetbackSensor As TPD.SensorArc = TCoolSetback.AddSensorArc(TSupToVav)
        TCoolSetbackSensor.AddNode(490, 160)
        Dim TSpaceHTempArc As TPD.SensorArc = TFlowTerminalHeatControl.AddSensorArcToComponent(TZone, 1)
        Dim TSpaceCTempArc As TPD.SensorArc = TFlowTerminalCoolGroupControl.AddSensorArcToComponent(TZone, 1)
        TSpaceHTempArc.AddNode(645, 210)
        TSpaceCTempArc.AddNode(645, 230)
        Dim TPassThroughSensor As TPD.SensorArc = TFlowTerminalCoolGradientControl.AddSensorArc(TSupplyDuct)
        TPassThroughSensor.AddNode(380, 40)

        'Set the control types
        THeatSetbackMin.ControlType = TPD.tpdControlType.tpdControlTypeMin
        THeatCombiner.ControlType = TPD.tpdControlType.tpdControlTypeMin

        ' Supply temperature heating signal: the setpoint is the highest zone LowerLimit plus the
        ' heating coil DeltaT with a negative gradient; maxheat 21 and DeltaT 10 give 31, with a
        ' band of 1.
        THeatSetback.Band = 1
        THeatSetback.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        THeatSetback.Gradient = -1
        THeatSetback.Max = 1
        THeatSetback.Min = 0
        THeatSetback.SensorArc1 = THeatSetbackSensor
        THeatSetback.SensorType = TPD.tpdSensorType.tpdSensorTemperature
        THeatSetback.Setpoint = maxheat + HeatingCoil.DeltaT

        ' Zone heating load signal on the heating preset with setpoint 0.5 and band 0.5; its
        ' cooling twin uses -0.5 and a positive gradient.
        THeatGroupCtrl.Band = 0.5
        THeatGroupCtrl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        THeatGroupCtrl.Gradient = -1
        THeatGroupCtrl.Max = 1
        THeatGroupCtrl.Min = 0
        THeatGroupCtrl.SensorArc1 = THeatGroupSensor
        THeatGroupCtrl.SensorType = TPD.tpdSensorType.tpdSensorLoad
        THeatGroupCtrl.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeating
        THeatGroupCtrl.Setpoint = 0.5

        TCoolSetbackMin.ControlType = TPD.tpdControlType.tpdControlTypeMin
        TCoolCombiner.ControlType = TPD.tpdControlType.tpdControlTypeMax

        ' Cooling temperature signal: the setpoint is the lowest zone UpperLimit minus the cooling
        ' coil DeltaT with a positive gradient; minheat 24 and DeltaT 10 give 14.
        TCoolSetback.Band = 1
        TCoolSetback.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TCoolSetback.Gradient = 1
        TCoolSetback.Max = 1
        TCoolSetback.Min = 0
        TCoolSetback.SensorArc1 = TCoolSetbackSensor
        TCoolSetback.SensorType = TPD.tpdSensorType.tpdSensorTemperature
        TCoolSetback.Setpoint = minheat - CoolingCoil.DeltaT

        TCoolGroupCtrl.Band = 0.5
        TCoolGroupCtrl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TCoolGroupCtrl.Gradient = 1
        TCoolGroupCtrl.Max = 1
        TCoolGroupCtrl.Min = 0
        TCoolGroupCtrl.SensorArc1 = TCoolGroupSensor
        TCoolGroupCtrl.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TCoolGroupCtrl.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCooling
        TCoolGroupCtrl.Setpoint = -0.5

        ' Max at the head of the fan chain, so the stronger of the heating and cooling branches
        ' sets fan speed.
        TFlowTerminalControl.ControlType = TPD.tpdControlType.tpdControlTypeMax
        TFlowTerminalHeatCombiner.ControlType = TPD.tpdControlType.tpdControlTypeMin
        TExtraCoolVSPeedControl.ControlType = TPD.tpdControlType.tpdControlTypeMax

        TFlowTerminalHeatControl.Band = 0.5
        TFlowTerminalHeatControl.Setpoint = 0
        TFlowTerminalHeatControl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalHeatControl.Gradient = -1
        TFlowTerminalHeatControl.Max = 1

        TFlowTerminalCoolGroupControl.Band = 0.5
        TFlowTerminalCoolGroupControl.Setpoint = 0
        TFlowTerminalCoolGroupControl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalCoolGroupControl.Gradient = 1
        TFlowTerminalCoolGroupControl.Max = 1

        ' Minimum fan-control output depends on client: zero with both fans' minimum flow tied to
        ' zone fresh air, or for UKBRStudio the square of the minimum-to-design fresh air ratio;
        ' 0.3 over 1.2 is 0.25, squared 0.0625.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            TFlowTerminalHeatControl.Min = 0
            TFlowTerminalCoolGroupControl.Min = 0
            TSupplyFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
            TReturnFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
        Else
            TFlowTerminalHeatControl.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
            TFlowTerminalCoolGroupControl.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
        End If

        TFlowTerminalHeatControl.SensorArc1 = TSpaceHTempArc
        TFlowTerminalHeatControl.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TFlowTerminalHeatControl.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeating
        TFlowTerminalHeatControl.Setpoint = 0

        TFlowTerminalCoolGroupControl.SensorArc1 = TSpaceCTempArc
        TFlowTerminalCoolGroupControl.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TFlowTerminalCoolGroupControl.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCooling
        TFlowTerminalCoolGroupControl.Setpoint = 0

        ' Setpoint 0 with pass-through type, so the exchanger follows the supply duct reading.
        TFlowTerminalCoolGradientControl.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
        TFlowTerminalCoolGradientControl.Setpoint = 0
        TFlowTerminalCoolGradientControl.SensorArc1 = TPassThroughSensor

        Dim THeatSetbackMinOptAshrae As TPD.Controller
        Dim THeatSetbackOptAshrae As TPD.Controller
        Dim TCoolSetbackMinOptAshrae As TPD.Controller
        Dim TCoolSetbackOptAshrae As TPD.Controller
        Dim TFlowTerminalFlowCtrl As TPD.Controller

        THeatSetbackMinOptAshrae = Nothing
        THeatSetbackOptAshrae = Nothing
        TCoolSetbackMinOptAshrae = Nothing
        TCoolSetbackOptAshrae = Nothing
        TFlowTerminalFlowCtrl = Nothing

        ' ASHRAE only: a switch-type controller on the optimiser fans out to three chained
        ' controllers, with control port 0 for the entering air high-limit, 1 for the return air
        ' pass-through and 2 for the supply air pass-through.
        If IsAshrae Then
            THeatSetbackMinOptAshrae = TSys.AddController
            THeatSetbackOptAshrae = TSys.AddController
            TCoolSetbackMinOptAshrae = TSys.AddController
            TCoolSetbackOptAshrae = TSys.AddController

            THeatSetbackMinOptAshrae.SetPosition(270, 60)
            THeatSetbackOptAshrae.SetPosition(200, 60)
            TCoolSetbackMinOptAshrae.SetPosition(320, 60)
            TCoolSetbackOptAshrae.SetPosition(280, 180)


            THeatSetbackMinOptAshrae.AddControlArc(TOptimiser)
            Dim ECtrlHeatArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(THeatSetbackOptAshrae)
            Dim ECtrlCoolArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(TCoolSetbackMinOptAshrae)
            Dim ECtrlFlowArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(TCoolSetbackOptAshrae)
            ECtrlHeatArc.AddNode(270, 70)
            ECtrlCoolArc.AddNode(270, 70)
            ECtrlFlowArc.AddNode(300, 80)

            'Connect up to sensors
            Dim ECtrlCoolSensorArc As TPD.SensorArc = TCoolSetbackMinOptAshrae.AddSensorArc(TSupplyDuct)
            Dim ECtrlHeatSensor As TPD.SensorArc = THeatSetbackOptAshrae.AddSensorArc(TEnterDuct)

            ECtrlCoolSensorArc.AddNode(380, 70)
            ECtrlHeatSensor.AddNode(140, 70)

            THeatSetbackMinOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypeSwitchArcsOpenClose
            ECtrlHeatArc.ControlPort = 0
            ECtrlFlowArc.ControlPort = 1
            ECtrlCoolArc.ControlPort = 2

            THeatSetbackOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypeNormal
            THeatSetbackOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            ' The high-limit setpoint is the optimiser's HighLimitShutoff with a narrow 0.01 band;
            ' with optimiser behaviour its Min is raised to 1.
            THeatSetbackOptAshrae.Setpoint = Optimiser.HighLimitShutoff
            THeatSetbackOptAshrae.Band = 0.01
            THeatSetbackOptAshrae.Gradient = 1
            THeatSetbackOptAshrae.SensorArc1 = ECtrlHeatSensor
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                THeatSetbackOptAshrae.Min = 1
            End If

            TCoolSetbackOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
            TCoolSetbackOptAshrae.Setpoint = 0
            TCoolSetbackOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            ' The sensor arc is created and assigned in one step, on the duct from return fan to
            ' return junction.
            TCoolSetbackOptAshrae.SensorArc1 = TCoolSetbackOptAshrae.AddSensorArc(TToMixtureBox)

            TCoolSetbackMinOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
            TCoolSetbackMinOptAshrae.Setpoint = 0
            TCoolSetbackMinOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            TCoolSetbackMinOptAshrae.SensorArc1 = ECtrlCoolSensorArc
        ElseIf Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            TFlowTerminalFlowCtrl = TSys.AddController
            TFlowTerminalFlowCtrl.SetPosition(320, 70)
            Dim TOptSensor As TPD.SensorArc = TFlowTerminalFlowCtrl.AddSensorArc(TSupplyDuct)
            TOptSensor.AddNode(380, 80)
            TFlowTerminalFlowCtrl.AddControlArc(TOptimiser).AddNode(270, 80)
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                TFlowTerminalFlowCtrl.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
                TFlowTerminalFlowCtrl.Name = rm.GetString("LBL_PassThroughOp")
            Else
                TFlowTerminalFlowCtrl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
                TFlowTerminalFlowCtrl.Min = 1
                TFlowTerminalFlowCtrl.Max = 1
            End If
            TFlowTerminalFlowCtrl.Setpoint = 0
            TFlowTerminalFlowCtrl.SensorArc1 = TOptSensor
        End If

        'Add the controllers to each day type
        For I3 As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            ' Each controller is attached to every calendar day type, counted from 1. Conditional
            ' controllers are attached under the same tests that created them, since their
            ' variables are Nothing otherwise.
            Dim ESch As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(I3)

            THeatSetbackMin.AddDayType(ESch)
            THeatSetback.AddDayType(ESch)
            THeatCombiner.AddDayType(ESch)
            THeatGroupCtrl.AddDayType(ESch)

            TCoolSetbackMin.AddDayType(ESch)
            TCoolSetback.AddDayType(ESch)
            TCoolCombiner.AddDayType(ESch)
            TCoolGroupCtrl.AddDayType(ESch)

            TFlowTerminalCoolGradientControl.AddDayType(ESch)
            TFlowTerminalControl.AddDayType(ESch)
            TFlowTerminalHeatCombiner.AddDayType(ESch)
            TExtraCoolVSPeedControl.AddDayType(ESch)
            TFlowTerminalHeatControl.AddDayType(ESch)
            TFlowTerminalCoolGroupControl.AddDayType(ESch)

            If IsAshrae Then
                THeatSetbackOptAshrae.AddDayType(ESch)
                THeatSetbackMinOptAshrae.AddDayType(ESch)
                TCoolSetbackOptAshrae.AddDayType(ESch)
                TCoolSetbackMinOptAshrae.AddDayType(ESch)

            ElseIf Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                TFlowTerminalFlowCtrl.AddDayType(ESch)
            End If
        Next I3

        'Now we are ready to add the components into the group header controller
        Dim ZGrpComponents(1) As TPD.SystemComponent
        ' The group template is the damper and zone pair with four per-zone controllers;
        ' SetMultiplicity then sets one copy per member.
        ZGrpComponents(0) = TDamper
        ZGrpComponents(1) = TZone

        Dim ZGrpControllers(3) As TPD.Controller
        ZGrpControllers(0) = THeatGroupCtrl
        ZGrpControllers(1) = TCoolGroupCtrl
        ZGrpControllers(2) = TFlowTerminalHeatControl
        ZGrpControllers(3) = TFlowTerminalCoolGroupControl

        Dim grp As TPD.ComponentGroup = TSys.AddGroup(ZGrpComponents, ZGrpControllers)

        'All we need to do now is to initialise the number of members
        grp.SetMultiplicity(Me.Members.Count)

        For Each hmem As sysPFPVAVMember In Me.Members
            ' The member damper's name is rebuilt from the zone name on each export, so renamed
            ' zones are reflected.
            hmem.Damper.Name = System.String.Format(rm.GetString("FMT_NameDamper"), hmem.Zone.Name)

            'Now the only thing that really varies from member to member are the zone and its primaries - the others follow through
            Dim TDamp As TPD.Damper = hmem.Damper.Export(grp.GetComponent(2 + Me.Members.IndexOf(hmem) * 2 + 1), False)
            ' Member slots are addressed as 2 plus two per member index: member 0 uses components
            ' 3 and 4, member 1 uses 5 and 6, in the damper-then-zone order of ZGrpComponents.
            Dim TZn As TPD.SystemZone = hmem.Zone.Export(grp.GetComponent(2 + Me.Members.IndexOf(hmem) * 2 + 2), False)
            ' A fan coil unit is built from the member's terminal fan and radiator in a
            ' parallel-terminal position and exported into the member's zone.
            Dim TFanCoil As TPD.FanCoilUnit = (New compFanCoilUnit(hmem, hmem.TerminalFan, hmem.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.ParrallelTerminal)).Export(TZn, True)
            ' When the cooling coil has a design condition, its TPD object is added to the fan
            ' coil's heating duty.
            If CoolingCoil.DesignCondition IsNot Nothing Then TFanCoil.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
            ' Damper capacity is set to the zone's floor area from its zone load.
            TDamp.Capacity = hmem.Zone.GetZoneLoad(TSys.GetPlantRoom.GetEnergyCentre).FloorArea

            ' Assigned on every pass, so after the loop the system multiplicity equals the last
            ' member's.
            TSys.Multiplicity = hmem.Multiplicity

            ' Zone flow sizing and ASHRAE fan coil sizing here apply only when the client is not
            ' UKBRStudio.
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                If hmem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    TZn.FlowRate.SizeValue1 = hmem.HeatingCoil.DeltaT
                    TZn.FlowRate.SizeValue2 = hmem.CoolingCoil.DeltaT
                End If

                If IsAshrae Then
                    Dim TestEnergyCentre As TPD.EnergyCentre = TSys.GetPlantRoom.GetEnergyCentre
                    ' Every energy centre design condition, counted from 1, goes to both the fan
                    ' coil's design and minimum flow rates, which are sized from the system coils'
                    ' DeltaT values rather than the member's.
                    For i As Integer = 1 To TestEnergyCentre.GetDesignConditionCount
                        TFanCoil.DesignFlowRate.AddDesignCondition(TestEnergyCentre.GetDesignCondition(i))
                        TFanCoil.MinimumFlowRate.AddDesignCondition(TestEnergyCentre.GetDesignCondition(i))
                    Next i

                    TFanCoil.DesignFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                    TFanCoil.DesignFlowRate.SizeValue2 = CoolingCoilField.DeltaT

                    TFanCoil.MinimumFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                    TFanCoil.MinimumFlowRate.SizeValue2 = CoolingCoilField.DeltaT

                End If

            End If

        Next hmem


        ' For UKBRStudio under NI regulations, bit value 1 is ORed into the exchanger flags,
        ' leaving the other bits unchanged.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = tpdxEnums.RegsType.NI Then
            THeatRecov.Flags = THeatRecov.Flags Or 1
        End If

        ' A sized optimiser flow ties both fans' minimum flow to the attached zones' fresh air;
        ' otherwise both copy the exported optimiser's minimum fresh air rate.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            If Optimiser.FlowType = tpdxEnums.FanType.Sized Then
                TOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
                TSupplyFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
                TReturnFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
            Else
                TSupplyFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
                TReturnFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
            End If

            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                TSupplyFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                TReturnFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                TOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
            End If
        End If

    End Sub


    ''' <summary>
    ''' Builds the network for clients other than UKBRStudio: adds a return damper, splits fan
    ''' pressures into damper drops, bounds coil off-coil temperatures from zone limits, drives
    ''' coils by zone load, the supply fan by duct pressure (or by damper demand for ASHRAE) and the
    ''' return fan by extract pressure. Like ExportUKBR it first writes the extract flow and
    ''' optimiser maximum fresh air from the supply fan.
    ''' </summary>
    Sub ExportTraditional(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        Dim TSys As TPD.System
        Dim TFreshAirJunc As TPD.Junction
        Dim TOutJunc As TPD.Junction
        Dim TFromZoneJunct As TPD.Junction
        Dim THeatRecov As TPD.Exchanger
        Dim TSupplyFan As TPD.Fan
        Dim TReturnFan As TPD.Fan
        Dim TZone As TPD.SystemZone
        Dim TDamper As TPD.Damper
        Dim TOutDamper As TPD.Damper
        Dim TOptimiser As TPD.Optimiser
        Dim THeatCoil As TPD.HeatingCoil
        Dim TCoolCoil As TPD.CoolingCoil
        Dim TDXCoil As TPD.DXCoil

        'Work out the boundaries for the setpoints from the control temps of all zones
        Dim minheat As Double = 150.0#
        ' Same zone-limit scan as ExportUKBR: lowest UpperLimit into minheat, highest LowerLimit
        ' into maxheat.
        Dim maxheat As Double = -50.0#
        For Each z As Zone In Zones
            If z.UpperLimit < minheat Then
                minheat = z.UpperLimit
            End If
            If z.LowerLimit > maxheat Then
                maxheat = z.LowerLimit
            End If
        Next z

        'Handle reconciliation of pressure drops
        Dim supface As Double = Me.FreshAirFan.Pressure
        ' Splits the fan pressures into design drops for supply damper, return damper and
        ' optimiser, plus a relief margin used by both pressure setpoints. supdamp and retdamp use
        ' the same formulas in every branch; only dampdp and relief differ.
        Dim retface As Double = Me.ExtractFan.Pressure
        Dim supdamp As Double
        Dim retdamp As Double
        Dim dampdp As Double
        Dim relief As Double
        ' Supply higher: 300 and 200 give supdamp 195, retdamp about 138.3, dampdp about 33.3 and
        ' relief 0.
        If supface > retface Then
            supdamp = supface * 2 / 3 - 5
            retdamp = retface * 2 / 3 + 5
            dampdp = (supface - retface) / 3
            relief = 0
        ElseIf supface = retface Then
            supdamp = supface * 2 / 3 - 5
            retdamp = retface * 2 / 3 + 5
            dampdp = (supdamp + 5) / 10
            relief = dampdp
        Else
            supdamp = supface * 2 / 3 - 5
            retdamp = retface * 2 / 3 + 5
            dampdp = (supdamp + 5) / 10
            relief = dampdp + retface - supface
        End If


        TSys = plant.AddSystem

        'Deal with ASHRAE front end data
        Select Case TypeStr
            Case rm.GetString("LBL_ASHRAESys6FullName")
                TSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & TSys.GUID, 6)
            Case rm.GetString("LBL_ASHRAESys8FullName")
                TSys.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & TSys.GUID, 8)
        End Select

        Me.GUID = TSys.GUID

        ' Both flags mirror IsAshrae; Ashrae10Opt gates the damper-demand fan control and the
        ' extra group controller.
        Dim Ashrae As Boolean = False
        Dim Ashrae10Opt As Boolean = False
        If IsAshrae Then
            Ashrae = True
            Ashrae10Opt = True
        End If

        TCoolCoil = Nothing
        TDXCoil = Nothing

        TSys.Name = TypeStr & " - " & Name

        TFreshAirJunc = TSys.AddJunction
        TOutJunc = TSys.AddJunction
        THeatRecov = Exchanger.Export(TSys, True)
        TSupplyFan = FreshAirFan.Export(TSys, True)
        TReturnFan = ExtractFan.Export(TSys, True)
        TDamper = TSys.AddDamper
        ' The extra damper sits on the return path between zone and return fan and takes retdamp
        ' as its design drop.
        TOutDamper = TSys.AddDamper
        TZone = TSys.AddSystemZone


        TOptimiser = Optimiser.Export(TSys, True)
        TFromZoneJunct = TSys.AddJunction

        THeatCoil = HeatingCoil.Export(TSys, True)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TDXCoil = CoolingCoil.ExportDXCoolingCoil(TSys, True)
        Else
            TCoolCoil = CoolingCoil.Export(TSys, True)
        End If

        TFreshAirJunc.SetPosition(100, 110)
        TOutJunc.SetPosition(100, 190)
        THeatRecov.SetPosition(160, 100)
        TOptimiser.SetPosition(240, 100)
        THeatCoil.SetPosition(350, 100)
        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TDXCoil.SetPosition(310, 100)
        Else
            TCoolCoil.SetPosition(310, 100)
        End If

        TSupplyFan.SetPosition(390, 100)
        TReturnFan.SetPosition(380, 240)
        TDamper.SetPosition(530, 90)
        TOutDamper.SetPosition(530, 240)
        TZone.SetPosition(630, 80)
        TFromZoneJunct.SetPosition(240, 200)

        TReturnFan.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        TOutDamper.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        TOutJunc.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        TFromZoneJunct.SetDirection(TPD.tpdDirection.tpdDirectionLeft)

        ' Pressure split results become design drops: supdamp for the supply damper (and each
        ' member damper later), retdamp for the return damper, dampdp for the optimiser.
        TDamper.DesignPressureDrop = supdamp
        TOutDamper.DesignPressureDrop = retdamp
        TOptimiser.DesignPressureDrop = dampdp

        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            ' The cooling off-coil minimum is the lowest zone UpperLimit minus the cooling coil
            ' DeltaT; 24 and 10 give 14.
            TDXCoil.MinimumOffcoil.Value = minheat - CoolingCoil.DeltaT
            If Ashrae Then
                ' ASHRAE replaces any existing modifiers with one additive table on outside
                ' temperature whose two points differ only by DeltaT_CfromF(5).
                TDXCoil.MinimumOffcoil.ClearModifiers()
                Dim TOff4HModCool As TPD.ProfileDataModifierTable
                TOff4HModCool = TDXCoil.MinimumOffcoil.AddModifierTable
                TOff4HModCool.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierAdd
                TOff4HModCool.Clear()
                TOff4HModCool.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeOutsideTemp)
                TOff4HModCool.AddPoint(0.5, minheat - CoolingCoil.DeltaT + tpdxMisc.DeltaT_CfromF(5))
                TOff4HModCool.AddPoint(0.6, minheat - CoolingCoil.DeltaT)
            End If

        Else
            TCoolCoil.MinimumOffcoil.Value = minheat - CoolingCoil.DeltaT
            If Ashrae Then
                TCoolCoil.MinimumOffcoil.ClearModifiers()
                Dim TOff4HModCool As TPD.ProfileDataModifierTable
                TOff4HModCool = TCoolCoil.MinimumOffcoil.AddModifierTable
                TOff4HModCool.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierAdd
                TOff4HModCool.Clear()
                TOff4HModCool.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeOutsideTemp)
                TOff4HModCool.AddPoint(0.5, minheat - CoolingCoil.DeltaT + tpdxMisc.DeltaT_CfromF(5))
                TOff4HModCool.AddPoint(0.6, minheat - CoolingCoil.DeltaT)
            End If
        End If

        ' The heating off-coil maximum is the highest zone LowerLimit plus the heating coil
        ' DeltaT; 21 and 10 give 31.
        THeatCoil.MaximumOffcoil.Value = maxheat + HeatingCoil.DeltaT

        'Main Flow
        Dim TEnterDuct As TPD.Duct
        ' Same air path as ExportUKBR except the return duct passes through TOutDamper before the
        ' return fan.
        If PreHeatCoil.Enabled Then
            Dim TPreHeatCoil As TPD.HeatingCoil = PreHeatCoil.Export(TSys, True)
            TPreHeatCoil.SetPosition(130, 100)
            TEnterDuct = TSys.AddDuct(TFreshAirJunc, 1, TPreHeatCoil, 1)
            TSys.AddDuct(TPreHeatCoil, 1, THeatRecov, 1)
        Else
            TEnterDuct = TSys.AddDuct(TFreshAirJunc, 1, THeatRecov, 1)
        End If
        TSys.AddDuct(THeatRecov, 1, TOptimiser, 1)

        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            TSys.AddDuct(TOptimiser, 1, TDXCoil, 1)
            TSys.AddDuct(TDXCoil, 1, THeatCoil, 1)
        Else
            TSys.AddDuct(TOptimiser, 1, TCoolCoil, 1)
            TSys.AddDuct(TCoolCoil, 1, THeatCoil, 1)
        End If
        Dim TSupplyDuct As TPD.Duct = TSys.AddDuct(THeatCoil, 1, TSupplyFan, 1)
        Dim TSupToVav As TPD.Duct = TSys.AddDuct(TSupplyFan, 1, TDamper, 1)
        TSys.AddDuct(TDamper, 1, TZone, 1)
        ' TreturnDuct is kept because the extract pressure sensor attaches to it.
        Dim TreturnDuct As TPD.Duct = TSys.AddDuct(TZone, 1, TOutDamper, 1)
        TreturnDuct.AddNode(680, 110)
        TreturnDuct.AddNode(680, 260)
        TSys.AddDuct(TOutDamper, 1, TReturnFan, 1)
        Dim TToMixtureBox As TPD.Duct = TSys.AddDuct(TReturnFan, 1, TFromZoneJunct, 1)
        TToMixtureBox.AddNode(250, 250)

        TSys.AddDuct(TFromZoneJunct, 1, THeatRecov, 2)
        TSys.AddDuct(TFromZoneJunct, 1, TOptimiser, 2)
        TSys.AddDuct(THeatRecov, 2, TOutJunc, 1)

        'Need to add the controllers to define the operation of the coils

        Dim THeatSetbackMin As TPD.Controller
        Dim THeatSetback As TPD.Controller

        Dim TCoolSetbackMin As TPD.Controller
        Dim TCoolSetback As TPD.Controller

        Dim TFlowTerminalHeatCombiner As TPD.Controller
        Dim TFlowTerminalHeatControl As TPD.Controller
        Dim TFlowTerminalCoolGradientControl As TPD.Controller
        Dim TFlowTerminalCool2Control As TPD.Controller
        Dim TFlowTerminalCoolMax As TPD.Controller

        Dim TFlowTerminalCoolGroupControl As TPD.Controller

        Dim TFlowTerminalControl As TPD.Controller

        Dim TOptExtractPresControl As TPD.Controller

        ' Roles follow the wiring, not the labels: THeatSetback and TCoolSetback read zone load,
        ' TFlowTerminalControl drives the supply fan, TFlowTerminalCoolGroupControl the return fan
        ' and TOptExtractPresControl the supply damper.
        THeatSetbackMin = TSys.AddController
        THeatSetbackMin.Name = rm.GetString("LBL_HeatMin")
        THeatSetback = TSys.AddController
        THeatSetback.Name = rm.GetString("LBL_HeatGroup")

        TCoolSetbackMin = TSys.AddController
        TCoolSetbackMin.Name = rm.GetString("LBL_CoolMin")
        TCoolSetback = TSys.AddController
        TCoolSetback.Name = rm.GetString("LBL_CoolGroup")

        TFlowTerminalControl = TSys.AddController
        TFlowTerminalControl.Name = rm.GetString("LBL_FanPresure")
        TFlowTerminalCoolGroupControl = TSys.AddController
        TFlowTerminalCoolGroupControl.Name = rm.GetString("LBL_ExtractPresure")


        TFlowTerminalCoolGradientControl = TSys.AddController
        TFlowTerminalCoolGradientControl.Name = rm.GetString("LBL_PassThrough")
        TFlowTerminalHeatControl = TSys.AddController
        TFlowTerminalHeatControl.Name = rm.GetString("LBL_Heating")
        TFlowTerminalHeatCombiner = TSys.AddController
        TFlowTerminalHeatCombiner.Name = rm.GetString("LBL_Cooling")
        TFlowTerminalCool2Control = TSys.AddController
        TFlowTerminalCool2Control.Name = rm.GetString("LBL_NotCooling")
        TFlowTerminalCoolMax = TSys.AddController
        TFlowTerminalCoolMax.Name = rm.GetString("LBL_HeatingMin")

        TOptExtractPresControl = TSys.AddController
        TOptExtractPresControl.Name = rm.GetString("LBL_Max")

        THeatSetbackMin.SetPosition(370, 180)
        THeatSetback.SetPosition(540, 180)

        TCoolSetbackMin.SetPosition(330, 200)
        TCoolSetback.SetPosition(570, 200)

        TFlowTerminalControl.SetPosition(440, 140)
        TFlowTerminalCoolGroupControl.SetPosition(460, 280)

        TFlowTerminalCoolGradientControl.SetPosition(320, 30)

        TFlowTerminalHeatControl.SetPosition(600, 140)
        TFlowTerminalHeatCombiner.SetPosition(620, 160)
        TFlowTerminalCool2Control.SetPosition(510, 160)
        TFlowTerminalCoolMax.SetPosition(570, 140)

        TOptExtractPresControl.SetPosition(540, 140)

        'First connect the controllers to the various fans etc.

        Dim ControlArc As TPD.ControlArc
        ' Each coil chain has two levels: a combiner on the coil (Min for heating, Max for
        ' cooling) over one zone-load controller.
        ControlArc = THeatSetbackMin.AddControlArc(THeatCoil)
        ControlArc.AddNode(360, 190)
        ControlArc = THeatSetbackMin.AddChainArc(THeatSetback)
        ControlArc.AddNode(380, 190)

        If Type = tpdxEnums.SystemType.sysBaseline6 Then
            ControlArc = TCoolSetbackMin.AddControlArc(TDXCoil)
        Else
            ControlArc = TCoolSetbackMin.AddControlArc(TCoolCoil)
        End If

        ControlArc.AddNode(320, 210)
        ControlArc = TCoolSetbackMin.AddChainArc(TCoolSetback)
        ControlArc.AddNode(340, 210)
        ControlArc = TFlowTerminalControl.AddControlArc(TSupplyFan)
        ControlArc.AddNode(410, 150)

        ControlArc = TFlowTerminalCoolGroupControl.AddControlArc(TReturnFan)
        ControlArc.AddNode(420, 290)

        ControlArc = TFlowTerminalCoolGradientControl.AddControlArc(THeatRecov)
        ControlArc.AddNode(180, 40)


        ' Damper logic: TOptExtractPresControl (Max) over the zone cooling-load controller and
        ' TFlowTerminalCoolMax (Min), which takes the zone heating-load controller and the supply
        ' temperature controller. The damper follows cooling demand or the lesser of heating
        ' demand and the supply temperature signal, whichever is larger.
        ControlArc = TFlowTerminalCoolMax.AddChainArc(TFlowTerminalHeatControl)
        ControlArc.AddNode(580, 150)

        ControlArc = TFlowTerminalCoolMax.AddChainArc(TFlowTerminalCool2Control)
        ControlArc.AddNode(580, 170)

        ControlArc = TOptExtractPresControl.AddChainArc(TFlowTerminalHeatCombiner)
        ControlArc.AddNode(550, 170)

        ControlArc = TOptExtractPresControl.AddChainArc(TFlowTerminalCoolMax)
        ControlArc.AddNode(550, 150)

        ' The damper combiner acts on the template damper, so each member copy in the group gets
        ' its own damper control.
        ControlArc = TOptExtractPresControl.AddControlArc(TDamper)

        'Sensor links
        Dim THeatSetbackSensor As TPD.SensorArc = THeatSetback.AddSensorArcToComponent(TZone, 1)
        THeatSetbackSensor.AddNode(645, 190)
        Dim TCoolSetbackSensor As TPD.SensorArc = TCoolSetback.AddSensorArcToComponent(TZone, 1)
        TCoolSetbackSensor.AddNode(645, 210)
        ' The extract pressure sensor reads the return duct from zone to return damper through
        ' SensorPort 778; the supply temperature sensor further down uses SensorPort 875 on the
        ' supply-to-damper duct.
        Dim TExtractPresArc As TPD.SensorArc = TFlowTerminalCoolGroupControl.AddSensorArc(TreturnDuct)
        TExtractPresArc.SensorPort = 778
        TExtractPresArc.AddNode(630, 290)
        Dim TSpaceCTempArc As TPD.SensorArc = TFlowTerminalHeatCombiner.AddSensorArcToComponent(TZone, 1)
        TSpaceCTempArc.AddNode(645, 170)
        Dim TSpaceHTempArc As TPD.SensorArc = TFlowTerminalHeatControl.AddSensorArcToComponent(TZone, 1)
        TSpaceHTempArc.AddNode(645, 150)
        Dim TNotCoolSensor As TPD.SensorArc = TFlowTerminalCool2Control.AddSensorArc(TSupToVav)
        TNotCoolSensor.SensorPort = 875
        Dim TPassThroughSensor As TPD.SensorArc = TFlowTerminalCoolGradientControl.AddSensorArc(TSupplyDuct)
        TPassThroughSensor.AddNode(380, 40)

        'Set the control types
        THeatSetbackMin.ControlType = TPD.tpdControlType.tpdControlTypeMin

        ' Zone heating load on the heating preset, setpoint 0, band 0.5, negative gradient; the
        ' cooling twin below uses a positive gradient.
        THeatSetback.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        THeatSetback.Setpoint = 0
        THeatSetback.Band = 0.5
        THeatSetback.Gradient = -1
        THeatSetback.Max = 1
        THeatSetback.Min = 0
        THeatSetback.SensorArc1 = THeatSetbackSensor
        THeatSetback.SensorType = TPD.tpdSensorType.tpdSensorLoad
        THeatSetback.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeating

        TCoolSetbackMin.ControlType = TPD.tpdControlType.tpdControlTypeMax

        TCoolSetback.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TCoolSetback.Setpoint = 0
        TCoolSetback.Band = 0.5
        TCoolSetback.Gradient = 1
        TCoolSetback.Max = 1
        TCoolSetback.Min = 0
        TCoolSetback.SensorArc1 = TCoolSetbackSensor
        TCoolSetback.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TCoolSetback.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCooling

        ' Return fan pressure controller: setpoint relief + 10 with band 5; relief 20 gives 30,
        ' relief 0 gives 10.
        TFlowTerminalCoolGroupControl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalCoolGroupControl.SensorType = TPD.tpdSensorType.tpdSensorPressure
        TFlowTerminalCoolGroupControl.Setpoint = relief + 10
        TFlowTerminalCoolGroupControl.Band = 5
        TFlowTerminalCoolGroupControl.Gradient = 1
        TFlowTerminalCoolGroupControl.Min = 0
        TFlowTerminalCoolGroupControl.Max = 1
        TFlowTerminalCoolGroupControl.SensorArc1 = TExtractPresArc

        TOptExtractPresControl.ControlType = TPD.tpdControlType.tpdControlTypeMax
        TFlowTerminalCoolMax.ControlType = TPD.tpdControlType.tpdControlTypeMin

        TFlowTerminalHeatControl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalHeatControl.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TFlowTerminalHeatControl.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeating
        TFlowTerminalHeatControl.Setpoint = 0
        TFlowTerminalHeatControl.Band = 0.5
        TFlowTerminalHeatControl.Gradient = -1
        TFlowTerminalHeatControl.Min = 0
        TFlowTerminalHeatControl.Max = 1
        TFlowTerminalHeatControl.SensorArc1 = TSpaceHTempArc

        TFlowTerminalHeatCombiner.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalHeatCombiner.SensorType = TPD.tpdSensorType.tpdSensorLoad
        TFlowTerminalHeatCombiner.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCooling
        TFlowTerminalHeatCombiner.Setpoint = 0
        TFlowTerminalHeatCombiner.Band = 0.5
        TFlowTerminalHeatCombiner.Gradient = 1
        TFlowTerminalHeatCombiner.Min = 0
        TFlowTerminalHeatCombiner.Max = 1
        TFlowTerminalHeatCombiner.SensorArc1 = TSpaceCTempArc

        TFlowTerminalCool2Control.ControlType = TPD.tpdControlType.tpdControlTypeNormal
        TFlowTerminalCool2Control.SensorType = TPD.tpdSensorType.tpdSensorTemperature
        ' Supply temperature signal setpoint is one below the highest zone LowerLimit; maxheat 21
        ' gives 20, with a positive gradient.
        TFlowTerminalCool2Control.Setpoint = maxheat - 1
        TFlowTerminalCool2Control.Band = 0.5
        TFlowTerminalCool2Control.Gradient = 1
        TFlowTerminalCool2Control.Min = 0
        TFlowTerminalCool2Control.Max = 1
        TFlowTerminalCool2Control.SensorArc1 = TNotCoolSensor

        TFlowTerminalCoolGradientControl.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
        TFlowTerminalCoolGradientControl.Setpoint = 0
        TFlowTerminalCoolGradientControl.SensorArc1 = TPassThroughSensor

        Dim TFlowTerminalGradControl As TPD.Controller
        Dim TFlowTerminalMADControl As TPD.Controller

        TFlowTerminalGradControl = Nothing
        TFlowTerminalMADControl = Nothing
        ' ASHRAE: the supply fan follows damper demand instead of duct pressure. A zone minimum
        ' fresh air controller joins the damper combiner, TFlowTerminalGradControl (Max) passes
        ' the damper combiner on, and TFlowTerminalControl becomes Linear with setpoint 0.99, band
        ' 0.09 and output between 0.1 and 1.
        If Ashrae10Opt Then
            TFlowTerminalMADControl = TSys.AddController
            TFlowTerminalMADControl.Name = rm.GetString("LBL_MinFreshAir")
            TFlowTerminalMADControl.SetPosition(570, 140)
            TFlowTerminalMADControl.SensorArc1 = TFlowTerminalMADControl.AddSensorArcToComponent(TZone, 1)
            TOptExtractPresControl.AddChainArc(TFlowTerminalMADControl)
            TFlowTerminalMADControl.SensorType = TPD.tpdSensorType.tpdSensorAreaAftLimitMinimumFreshAir
            TFlowTerminalMADControl.Setpoint = 0
            TFlowTerminalMADControl.Band = 1
            TFlowTerminalMADControl.Gradient = -1

            TFlowTerminalGradControl = TSys.AddController
            TFlowTerminalGradControl.AddChainArc(TOptExtractPresControl)
            TFlowTerminalGradControl.ControlType = TPD.tpdControlType.tpdControlTypeMax
            TFlowTerminalGradControl.SetPosition(470, 140)

            TFlowTerminalControl.AddChainArc(TFlowTerminalGradControl)
            TFlowTerminalControl.ControlType = TPD.tpdControlType.tpdControlTypeLinear
            TFlowTerminalControl.Setpoint = 0.99
            TFlowTerminalControl.Band = 0.09
            TFlowTerminalControl.Gradient = 1
            TFlowTerminalControl.Min = 0.1
            TFlowTerminalControl.Max = 1.0#
        Else
            ' Otherwise the supply fan holds supply-to-damper duct pressure at supdamp + relief +
            ' 5 with band 5 and a negative gradient; supdamp 195 and relief 0 give 200.
            Dim TFan As TPD.SensorArc = TFlowTerminalControl.AddSensorArc(TSupToVav)
            TFan.AddNode(490, 150)
            TFlowTerminalControl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
            TFlowTerminalControl.SensorType = TPD.tpdSensorType.tpdSensorPressure
            TFlowTerminalControl.Setpoint = supdamp + relief + 5
            TFlowTerminalControl.Band = 5
            TFlowTerminalControl.Gradient = -1
            TFlowTerminalControl.Min = 0
            TFlowTerminalControl.Max = 1
            TFlowTerminalControl.SensorArc1 = TFan
        End If

        Dim THeatSetbackMinOptAshrae As TPD.Controller
        Dim THeatSetbackOptAshrae As TPD.Controller
        Dim TCoolSetbackMinOptAshrae As TPD.Controller
        Dim TCoolSetbackOptAshrae As TPD.Controller

        Dim TFlowTerminalFlowCtrl As TPD.Controller

        THeatSetbackMinOptAshrae = Nothing
        THeatSetbackOptAshrae = Nothing
        TCoolSetbackMinOptAshrae = Nothing
        TCoolSetbackOptAshrae = Nothing
        TFlowTerminalFlowCtrl = Nothing

        ' The ASHRAE optimiser switch block is wired as in ExportUKBR, with the same ports and
        ' setpoints; only one controller's position differs.
        If IsAshrae Then
            THeatSetbackMinOptAshrae = TSys.AddController
            THeatSetbackOptAshrae = TSys.AddController
            TCoolSetbackMinOptAshrae = TSys.AddController
            TCoolSetbackOptAshrae = TSys.AddController

            THeatSetbackMinOptAshrae.SetPosition(270, 60)
            THeatSetbackOptAshrae.SetPosition(200, 60)
            TCoolSetbackMinOptAshrae.SetPosition(370, 60)
            TCoolSetbackOptAshrae.SetPosition(280, 180)


            THeatSetbackMinOptAshrae.AddControlArc(TOptimiser)
            Dim ECtrlHeatArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(THeatSetbackOptAshrae)
            Dim ECtrlCoolArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(TCoolSetbackMinOptAshrae)
            Dim ECtrlFlowArc As TPD.ControlArc = THeatSetbackMinOptAshrae.AddChainArc(TCoolSetbackOptAshrae)
            ECtrlHeatArc.AddNode(270, 70)
            ECtrlCoolArc.AddNode(270, 70)
            ECtrlFlowArc.AddNode(300, 80)

            'Connect up to sensors
            Dim ECtrlCoolSensorArc As TPD.SensorArc = TCoolSetbackMinOptAshrae.AddSensorArc(TSupplyDuct)
            Dim ECtrlHeatSensor As TPD.SensorArc = THeatSetbackOptAshrae.AddSensorArc(TEnterDuct)

            ECtrlCoolSensorArc.AddNode(380, 70)
            ECtrlHeatSensor.AddNode(140, 70)

            THeatSetbackMinOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypeSwitchArcsOpenClose
            ECtrlHeatArc.ControlPort = 0
            ECtrlFlowArc.ControlPort = 1
            ECtrlCoolArc.ControlPort = 2

            THeatSetbackOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypeNormal
            THeatSetbackOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            THeatSetbackOptAshrae.Setpoint = Optimiser.HighLimitShutoff
            THeatSetbackOptAshrae.Band = 0.01
            THeatSetbackOptAshrae.Gradient = 1
            THeatSetbackOptAshrae.SensorArc1 = ECtrlHeatSensor
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                THeatSetbackOptAshrae.Min = 1
            End If

            TCoolSetbackOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
            TCoolSetbackOptAshrae.Setpoint = 0
            TCoolSetbackOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            TCoolSetbackOptAshrae.SensorArc1 = TCoolSetbackOptAshrae.AddSensorArc(TToMixtureBox)

            TCoolSetbackMinOptAshrae.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
            TCoolSetbackMinOptAshrae.Setpoint = 0
            TCoolSetbackMinOptAshrae.SensorType = TPD.tpdSensorType.tpdSensorTemperature
            TCoolSetbackMinOptAshrae.SensorArc1 = ECtrlCoolSensorArc
        ElseIf Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            TFlowTerminalFlowCtrl = TSys.AddController
            TFlowTerminalFlowCtrl.SetPosition(320, 70)
            Dim TOptSensor As TPD.SensorArc = TFlowTerminalFlowCtrl.AddSensorArc(TSupplyDuct)
            TOptSensor.AddNode(380, 80)
            ControlArc = TFlowTerminalFlowCtrl.AddControlArc(TOptimiser)
            ControlArc.AddNode(270, 80)
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                TFlowTerminalFlowCtrl.ControlType = TPD.tpdControlType.tpdControlTypePassThrough
                TFlowTerminalFlowCtrl.Name = rm.GetString("LBL_PassThroughOp")
            Else
                TFlowTerminalFlowCtrl.ControlType = TPD.tpdControlType.tpdControlTypeNormal
                TFlowTerminalFlowCtrl.Min = 1
                TFlowTerminalFlowCtrl.Max = 1
            End If
            TFlowTerminalFlowCtrl.Setpoint = 0
            TFlowTerminalFlowCtrl.SensorArc1 = TOptSensor
        End If

        'Add the controllers to each day type
        For I3 As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            ' Day types are attached from 1 to the calendar count; the two Ashrae10Opt controllers
            ' join only when they were created. The optimiser flow controller is attached when
            ' IsAshrae is false and behaviour is not Optimiser.
            Dim ESch As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(I3)

            THeatSetbackMin.AddDayType(ESch)
            THeatSetback.AddDayType(ESch)
            TCoolSetbackMin.AddDayType(ESch)
            TCoolSetback.AddDayType(ESch)

            TFlowTerminalCoolGradientControl.AddDayType(ESch)
            TFlowTerminalControl.AddDayType(ESch)
            TFlowTerminalCoolGroupControl.AddDayType(ESch)
            TFlowTerminalHeatControl.AddDayType(ESch)
            TFlowTerminalHeatCombiner.AddDayType(ESch)
            TFlowTerminalCool2Control.AddDayType(ESch)
            TFlowTerminalCoolMax.AddDayType(ESch)
            TOptExtractPresControl.AddDayType(ESch)
            If Ashrae10Opt Then
                TFlowTerminalGradControl.AddDayType(ESch)
                TFlowTerminalMADControl.AddDayType(ESch)
            End If

            If IsAshrae Then
                THeatSetbackOptAshrae.AddDayType(ESch)
                THeatSetbackMinOptAshrae.AddDayType(ESch)
                TCoolSetbackOptAshrae.AddDayType(ESch)
                TCoolSetbackMinOptAshrae.AddDayType(ESch)

            ElseIf Optimiser.Behaviour <> tpdxEnums.MixingBoxType.Optimiser Then
                TFlowTerminalFlowCtrl.AddDayType(ESch)
            End If

        Next I3

        'Now we are ready to add the components into the group header controller
        Dim ZGrpComponents(1) As TPD.SystemComponent
        ZGrpComponents(0) = TDamper
        ZGrpComponents(1) = TZone

        ' Seven per-zone controllers at indexes 0 to 6; ReDim Preserve grows the array to eight
        ' for the ASHRAE minimum fresh air controller while keeping the first seven.
        Dim ZGrpControllers() As TPD.Controller = New TPD.Controller(6) {}
        ZGrpControllers(0) = THeatSetback
        ZGrpControllers(1) = TCoolSetback
        ZGrpControllers(2) = TFlowTerminalHeatCombiner
        ZGrpControllers(3) = TFlowTerminalHeatControl
        ZGrpControllers(4) = TFlowTerminalCool2Control
        ZGrpControllers(5) = TFlowTerminalCoolMax
        ZGrpControllers(6) = TOptExtractPresControl
        If Ashrae10Opt Then
            ReDim Preserve ZGrpControllers(7)
            ZGrpControllers(7) = TFlowTerminalMADControl
        End If

        Dim grp As TPD.ComponentGroup = TSys.AddGroup(ZGrpComponents, ZGrpControllers)

        'All we need to do now is to initialise the number of members
        grp.SetMultiplicity(Me.Members.Count)


        ' Per-member export follows ExportUKBR, and each member damper also gets supdamp as its
        ' design drop and a zero-capacity minimum flow type.
        For Each hmem As sysPFPVAVMember In Me.Members

            hmem.Damper.Name = System.String.Format(rm.GetString("FMT_NameDamper"), hmem.Zone.Name)

            'Now the only thing that really varies from member to member are the zone and its primaries - the others follow through
            Dim TDamp As TPD.Damper = hmem.Damper.Export(grp.GetComponent(2 + Me.Members.IndexOf(hmem) * 2 + 1), False)
            Dim TZn As TPD.SystemZone = hmem.Zone.Export(grp.GetComponent(2 + Me.Members.IndexOf(hmem) * 2 + 2), False)
            Dim TFanCoil As TPD.FanCoilUnit = (New compFanCoilUnit(hmem, hmem.TerminalFan, hmem.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.ParrallelTerminal)).Export(TZn, True)
            If CoolingCoil.DesignCondition IsNot Nothing Then TFanCoil.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
            TDamp.Capacity = hmem.Zone.GetZoneLoad(TSys.GetPlantRoom.GetEnergyCentre).FloorArea
            TDamp.DesignPressureDrop = supdamp
            TDamp.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateZeroCapacity

            TSys.Multiplicity = hmem.Multiplicity

            ' Here zone flow sizing and ASHRAE fan coil sizing apply for every client reaching
            ' this method.
            If hmem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                TZn.FlowRate.SizeValue1 = hmem.HeatingCoil.DeltaT
                TZn.FlowRate.SizeValue2 = hmem.CoolingCoil.DeltaT
            End If

            If IsAshrae Then
                Dim TestEnergyCentre As TPD.EnergyCentre = TSys.GetPlantRoom.GetEnergyCentre
                For i As Integer = 1 To TestEnergyCentre.GetDesignConditionCount
                    TFanCoil.DesignFlowRate.AddDesignCondition(TestEnergyCentre.GetDesignCondition(i))
                    TFanCoil.MinimumFlowRate.AddDesignCondition(TestEnergyCentre.GetDesignCondition(i))
                Next i

                TFanCoil.DesignFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                TFanCoil.DesignFlowRate.SizeValue2 = CoolingCoilField.DeltaT

                TFanCoil.MinimumFlowRate.SizeValue1 = HeatingCoilField.DeltaT
                TFanCoil.MinimumFlowRate.SizeValue2 = CoolingCoilField.DeltaT

            End If

        Next hmem

        ' Same minimum-flow rule as ExportUKBR, with no client test; a sized supply fan also marks
        ' the return damper's design flow as sized.
        If Optimiser.FlowType = tpdxEnums.FanType.Sized Then
            TOptimiser.MinFreshAirType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
            TSupplyFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
            TReturnFan.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAllAttachedZonesFreshAir
        Else
            TSupplyFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
            TReturnFan.MinimumFlowRate.Value = TOptimiser.MinFreshAirRate.Value
        End If

        If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
            TSupplyFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
            TReturnFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
            TOutDamper.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
            TOptimiser.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
        End If

    End Sub

    ''' <summary>
    ''' Attaches the schedule to the exported optimiser and picks the mode by assignment order:
    ''' MinFreshAir, overwritten by Recirculate for ASHRAE. For clients other than UKBRStudio with
    ''' mixing-box behaviour the schedule is then removed again.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeMinFreshAir
        If IsAshrae Then
            Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeRecirculate
        End If

        ' Uses And rather than AndAlso, so both conditions are evaluated every time.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio And _
            Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then
            Optimiser.TPDObject.RemoveSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh system, whose constructor builds default components, copies scalar settings,
    ''' replaces every component with a clone owned by the new system and calls InitComponents so
    ''' Components lists the clones. Zones are mapped by GUID through the zones dictionary, which
    ''' throws KeyNotFoundException for a missing GUID. Assigning Zones creates default members,
    ''' which the loop then fills from the matching source member.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As System.Collections.Generic.Dictionary(Of String, TPDx.Zone), ByVal grps As System.Collections.Generic.Dictionary(Of TPDx.BaseGroup, TPDx.BaseGroup), ByVal dcs As System.Collections.Generic.Dictionary(Of TPDx.DesignCondition, TPDx.DesignCondition)) As TPDx.HVACSystem
        Dim ret_sys As New sysPFPVAV

        ret_sys.Description = Me.Description
        ret_sys.Multiplicity = Me.Multiplicity
        ret_sys.Name = Me.Name
        ' The GUID is copied, so clone and source share an identifier until the clone is exported.
        ret_sys.GUID = Me.GUID
        ret_sys.ExcludeFromExport = Me.ExcludeFromExport

        ' Component Clone takes the dictionaries as (dcs, grps), the reverse of this method's
        ' parameter order.
        ret_sys.ExtractFan = Me.ExtractFan.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.FreshAirFan = Me.FreshAirFan.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.Exchanger = Me.Exchanger.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.Optimiser = Me.Optimiser.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.HeatingCoil = Me.HeatingCoil.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.CoolingCoil = Me.CoolingCoil.Clone(ret_sys, Nothing, dcs, grps)
        ret_sys.PreHeatCoil = Me.PreHeatCoil.Clone(ret_sys, Nothing, dcs, grps)
        ' Needed because the constructor's Components list still refers to the default components
        ' replaced above.
        ret_sys.InitComponents()

        Dim new_zs As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each zn As Zone In Me.Zones
            new_zs.Add(zones(zn.GUID))
        Next zn
        ' The setter creates one member per zone with default terminal settings and points each
        ' zone at ret_sys.
        ret_sys.Zones = new_zs

        'Now copy the member info so that the zones are correctly mapped and initialised
        For Each rmmb As sysPFPVAVMember In ret_sys.Members
            ' Source members are looked up by the new zone's GUID, so this relies on each mapped
            ' zone carrying the GUID of the source zone it stands for.
            Dim old_mmb As sysPFPVAVMember = Me.FindMemberByGUID(rmmb.Zone.GUID)

            rmmb.Description = old_mmb.Description
            rmmb.Radiator = old_mmb.Radiator.Clone(ret_sys, Nothing, dcs, grps)
            rmmb.Damper = old_mmb.Damper.Clone(ret_sys, Nothing, dcs, grps)
            rmmb.TerminalFan = old_mmb.TerminalFan.Clone(ret_sys, Nothing, dcs, grps)

            ' Re-pointing the zone and rebuilding the member's components follow the part
            ' replacements, as in AddZone.
            rmmb.Zone.System = ret_sys
            rmmb.InitComponents()
        Next rmmb

        ' RegsObject is cloned only when the source has one; otherwise the new system's value is
        ' left as constructed.
        If Me.RegsObject IsNot Nothing Then ret_sys.RegsObject = Me.RegsObject.Clone

        Return ret_sys
    End Function


    ''' <summary>
    ''' Copies fan, exchanger and terminal fan settings into PropertyTransferStore, taking all
    ''' terminal values from the first member. Members.Item(0) is read before any store field is
    ''' written, so if that read fails nothing changes and the bare Catch hands over to the base
    ''' implementation.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            Dim mem1 As sysPFPVAVMember = Me.Members.Item(0)
            With Me.PropertyTransferStore
                .SupplyFanSet = True
                .SupplyFanSFP = Me.FreshAirFan.SFP
                .SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
                .ExtractFanSet = True
                .ExtractFanSFP = Me.ExtractFan.SFP
                .ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
                .ExchangerSet = True
                .ExchangerSensEff = Me.Exchanger.SensibleEfficiency
                .ExchangerLateEff = Me.Exchanger.LatentEfficiency

                .TerminalFanSet = True
                ' Only the flow field matching the fan type is written: air changes, flow per
                ' floor area or absolute rate; a Sized fan writes none, and FanType is stored so
                ' the apply side can restore it.
                If mem1.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                    .TerminalFanFlowRateACH = mem1.TerminalFan.FlowRateACH
                ElseIf mem1.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                    .TerminalFanFlowPerArea = mem1.TerminalFan.FlowRatePerMetreSq
                ElseIf mem1.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                    .TerminalFanFlowRate = mem1.TerminalFan.FlowRate
                End If
                .TerminalFanSFP = mem1.TerminalFan.SFP
                .TerminalFanHeatGain = mem1.TerminalFan.HeatGainFactor
                .TerminalFanFlowSizeType = mem1.TerminalFan.FanType

                ' AmendForUKBR runs last, after every field has been set.
                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then .AmendForUKBR()

            End With
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Pushes store values back wherever the matching Set flag is true, with terminal settings
    ''' going to every member. A zero flow value counts as not supplied and keeps the member's
    ''' current value; ACH 0 and rate 0.5 change only FlowRate. On any exception the base
    ''' implementation runs, after whatever assignments already succeeded.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    Me.FreshAirFan.SFP = .SupplyFanSFP
                    Me.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If

                If .ExtractFanSet Then
                    Me.ExtractFan.SFP = .ExtractFanSFP
                    Me.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If

                If .ExchangerSet Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If

                If .TerminalFanSet Then
                    For Each mem1 As sysPFPVAVMember In Me.Members
                        mem1.TerminalFan.SFP = .TerminalFanSFP

                        If .TerminalFanFlowRateACH <> 0 Then mem1.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then mem1.TerminalFan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then mem1.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        mem1.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        mem1.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next mem1
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure a preheat coil exists and is in Components before reading or writing, then
    ''' serialises base data and each component under a fixed key. After a read, InitComponents
    ''' rebuilds Components and the coil setpoint flags from the fields as they now stand.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()
        End If
        MyBase.Serialise(node)
        ' These key names identify each component in stored files; changing one changes what a
        ' read looks for.
        node.Serialise("Exchanger", ExchangerField)
        node.Serialise("FreshAirFan", FreshAirFanField)
        node.Serialise("ExtractFan", ExtractFanField)
        node.Serialise("Optimiser", OptimiserField)
        node.Serialise("HeatingCoil", HeatingCoilField)
        node.Serialise("CoolingCoil", CoolingCoilField)
        node.Serialise("PreHeatCoil", PreHeatCoilField)

        If node.Type = XmlWrapper.WRType.Read Then
            'We should call init components if we have loaded a file to configure it properly
            InitComponents()
        End If
    End Sub

End Class
