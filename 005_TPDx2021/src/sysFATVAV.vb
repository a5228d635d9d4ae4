' Models one central air-handling system that serves several zones through per-zone members, and
' exports it as a plant-room system network. The constructor builds seven central components
' (pre-heat coil, exchanger, fresh-air and extract fans, mixing box, heating and cooling coils),
' and InitComponents lists them in Components. Any replacement of these fields, as in Clone or
' Serialise, has to be followed by InitComponents. Assigning Zones or calling AddZone keeps one
' member per zone, each with its own damper, radiator and terminal fan. Export lays out ducts,
' controllers and a zone group repeated per member, and stamps the exported system's GUID on this
' object so RetreieveResults can later match that system and read heating demand back.
Option Explicit On
Imports TPDx2021.tpdxEnums

Public Class sysFATVAV
        Inherits HVACSystem

        ''' <summary>
        ''' Central components shared by every member zone. The public properties replace them
        ''' without touching Components, so a caller that swaps one must call InitComponents
        ''' afterwards, as Clone and Serialise do.
        ''' </summary>
        Private ExchangerField As compExchanger = Nothing
        Private FreshAirFanField As compFan = Nothing
        Private ExtractFanField As compFan = Nothing
        Private OptimiserField As compOptimiser = Nothing
        Private HeatingCoilField As compHeatCoil = Nothing
        Private CoolingCoilField As compCoolCoil = Nothing
        Private PreHeatCoilField As compPreHeat = Nothing

        ''' <summary>
        ''' Builds default components owned by this system, names them from resources, sets default
        ''' fan and coil settings, and finally lists them through InitComponents, so a new instance
        ''' can be exported without further set-up.
        ''' </summary>
        Sub New(ByVal model As Model)
            MyBase.New(model)
            ExchangerField = New compExchanger(Me, False)
            FreshAirFanField = New compFan(Me, False, True, False)
            ExtractFanField = New compFan(Me, False, True, False)
            OptimiserField = New compOptimiser(Me)
            HeatingCoilField = New compHeatCoil(Me)
            CoolingCoilField = New compCoolCoil(Me)
            PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        ' Default specific fan powers are 1.0 for the supply fan and 0.6 for the extract fan;
        ' ApplyPropertyTransferStore may overwrite both.
        FreshAirFanField.SFP = 1.0
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.6
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        OptimiserField.Name = RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = RM.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = RM.GetString("LBL_CoolingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        ' Extra option 2 is switched on for the cooling coil and the supply fan, while Export
        ' tests only option 1 on each. The dew point of 5.0 feeds the offcoil modifier table that
        ' Export builds when cooling option 1 is on.
        CoolingCoil.SetExtraOption(2, True)
        CoolingCoil.DehumDewpoint = 5.0
        FreshAirFan.SetExtraOption(2, True)
        ' Runs last so Components holds the fully configured instances rather than unnamed ones.
        InitComponents()
    End Sub

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return SystemType.sysFATVAV
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_FATVAV")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components from the current fields in a fixed order, pre-heat coil first and
    ''' cooling coil last. Clearing first means repeated calls never leave duplicate entries.
    ''' </summary>
    Overrides Sub InitComponents()
            Components.Clear()
            Components.Add(PreHeatCoilField)
            Components.Add(ExchangerField)
            Components.Add(FreshAirFanField)
            Components.Add(ExtractFanField)
            Components.Add(OptimiserField)
            Components.Add(HeatingCoilField)
            Components.Add(CoolingCoilField)
            ' Only the central heating and cooling coils are flagged as having a setpoint, and the
            ' flags are set before the base call so the base sees them.
            HeatingCoilField.HasSetpoint = True
            CoolingCoilField.HasSetpoint = True
            ' The base class runs after the list is filled, so whatever it does to Components
            ' covers all seven entries.
            Call MyBase.InitComponents()
        End Sub

        ''' <summary>
        ''' Adds no behaviour of its own; every initialisation type is handled by the base class.
        ''' </summary>
        Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Call MyBase.InitSpecial(type)
    End Sub

        ''' <summary>
        ''' Each component property only swaps the backing field, so Components keeps pointing at
        ''' the old object until InitComponents runs.
        ''' </summary>
        Public Property PreHeatCoil() As compPreHeat
            Get
                Return PreHeatCoilField
            End Get
            Set(value As compPreHeat)
                PreHeatCoilField = value
            End Set
        End Property

        Public Property ExtractFan() As compFan
            Get
                Return ExtractFanField
            End Get
            Set(value As compFan)
                ExtractFanField = value
            End Set
        End Property

        Public Property FreshAirFan() As compFan
            Get
                Return FreshAirFanField
            End Get
            Set(value As compFan)
                FreshAirFanField = value
            End Set
        End Property

        Public Property Exchanger() As compExchanger
            Get
                Return ExchangerField
            End Get
            Set(value As compExchanger)
                ExchangerField = value
            End Set
        End Property

        Public Property Optimiser() As compOptimiser
            Get
                Return OptimiserField
            End Get
            Set(value As compOptimiser)
                OptimiserField = value
            End Set
        End Property

        Public Property HeatingCoil() As compHeatCoil
            Get
                Return HeatingCoilField
            End Get
            Set(value As compHeatCoil)
                HeatingCoilField = value
            End Set
        End Property

        Public Property CoolingCoil() As compCoolCoil
            Get
                Return CoolingCoilField
            End Get
            Set(value As compCoolCoil)
                CoolingCoilField = value
            End Set
        End Property

    ''' <summary>
    ''' The getter returns the backing list directly. The setter brings Members into line with the
    ''' new list and points every zone at this system.
    ''' </summary>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As System.Collections.ObjectModel.Collection(Of Zone))
            ' The base setter stores the list first, so the checks below read the new zones back
            ' through the getter.
            MyBase.Zones = value
            Dim member As sysFATVAVMember
            ' Walks Members backwards so that removing an entry does not shift the entries still
            ' to be checked. A member is dropped when its zone is no longer in the list.
            For x = Members.Count - 1 To 0 Step -1
                member = CType(Members(x), sysFATVAVMember)
                If Not Zones.Contains(member.Zone) Then
                    Members.Remove(member)
                End If
            Next
            Dim zne As Zone
            Dim found As Boolean
            ' For each zone, a linear search by reference decides whether a member already exists;
            ' existing members keep their settings unchanged.
            For x = Zones.Count - 1 To 0 Step -1
                zne = Zones(x)
                zne.System = Me
                found = False
                For y = 0 To Members.Count - 1
                    If Members(y).Zone Is zne Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    ' A zone with no member gets a fresh one whose terminal fan is set to 8 air
                    ' changes per hour. Clone relies on this and then overwrites the new member's
                    ' components.
                    Dim m As New sysFATVAVMember(Me)
                    m.Zone = zne
                    m.TerminalFan.FlowRateACH = 8
                    Members.Add(m)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' A zone already in Zones is ignored completely, so calling this twice with the same zone
    ''' still leaves one member.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
            If Not Zones.Contains(_zone) Then
                Zones.Add(_zone)
                _zone.System = Me
                Dim found As Boolean = False
                For y = 0 To Members.Count - 1
                    If Members(y).Zone Is _zone Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    Dim m As New sysFATVAVMember(Me)
                    m.Zone = _zone
                    ' When members already exist, the new member copies the first member's
                    ' description and clones its radiator, damper and terminal fan, so new zones
                    ' inherit the current terminal set-up. Otherwise it falls back to the same 8
                    ' air changes per hour default as the Zones setter.
                    If Members.Count > 0 Then
                        Dim c As sysFATVAVMember = CType(Members.First, sysFATVAVMember)
                        m.Description = c.Description
                        ' Clones get the new member as owner and Nothing for both dictionaries, so
                        ' no design condition or group mapping is applied to them.
                        m.Radiator = CType(c.Radiator.Clone(m, Nothing, Nothing), compHeatCoil)
                        m.Damper = CType(c.Damper.Clone(m, Nothing, Nothing), compDamper)
                        m.TerminalFan = CType(c.TerminalFan.Clone(m, Nothing, Nothing), compFan)
                        ' Heating and electrical groups are shared with the first member rather
                        ' than cloned, so all members stay in the same groups.
                        If c.Radiator.HeatingGroup IsNot Nothing Then
                            m.Radiator.HeatingGroup = c.Radiator.HeatingGroup
                        End If
                        If c.TerminalFan.ElecGroup IsNot Nothing Then
                            m.TerminalFan.ElecGroup = c.TerminalFan.ElecGroup
                        End If
                        ' Refreshes the member's component list after the three clones replaced
                        ' its defaults.
                        m.InitComponents()
                        m.Zone.System = Me
                    Else
                        m.TerminalFan.FlowRateACH = 8
                    End If
                    Members.Add(m)
                End If
            End If
        End Sub

    ''' <summary>
    ''' Builds the whole network inside the given plant room: components, ducts, controllers, day
    ''' types and a zone group repeated once per member, then sets flow types on one of two
    ''' branches. It also changes this object, overwriting the extract fan flow, the mixing box
    ''' maximum fresh air and GUID.
    ''' </summary>
    Public Overrides Sub Export(plant As TPD.PlantRoom)

            ' Extract flow and maximum fresh air are both made equal to the supply fan flow before
            ' any component is exported, so the exported fans and mixing box carry balanced
            ' values.
            ExtractFan.FlowRate = FreshAirFan.FlowRate
            Optimiser.MaxFreshAir = FreshAirFan.FlowRate

            ' Starts at 150 and -50 so that any zone tightens them; with no zones these starting
            ' values reach the coil offcoil limits unchanged. For example, zones with upper limits
            ' 25 and 24 and lower limits 19 and 21 give 24 and 21.
            Dim lowestUpperLimit As Double = 150.0
            Dim highestLowerLimit As Double = -50.0

            For Each z As Zone In Zones
                If z.UpperLimit < lowestUpperLimit Then
                    lowestUpperLimit = z.UpperLimit
                End If
                If z.LowerLimit > highestLowerLimit Then
                    highestLowerLimit = z.LowerLimit
                End If
            Next

            ' Splits the supply and extract fan pressures into damper and mixing-box pressure
            ' drops. With supply 300 and extract 200, the supply damper gets 300*2/3-5 = 195, the
            ' extract damper 200*2/3+5 = 138.33, the mixing box (300-200)/3 = 33.33, and the extra
            ' flow drop is 0.
            Dim d1 As Double = FreshAirFan.Pressure
            Dim d2 As Double = ExtractFan.Pressure
            Dim dNomdp As Double
            Dim dImdp As Double
            Dim dflowimdp As Double
            Dim flowNomDP As Double
            If d1 > d2 Then
                dNomdp = d1 * 2 / 3 - 5
                dImdp = d2 * 2 / 3 + 5
                dflowimdp = (d1 - d2) / 3
                flowNomDP = 0
            ElseIf d1 = d2 Then
                dNomdp = d1 * 2 / 3 - 5
                dImdp = d2 * 2 / 3 + 5
                dflowimdp = (dNomdp + 5) / 10
                flowNomDP = dflowimdp
            Else
                ' Extract pressure higher, for example supply 150 and extract 300: supply damper
                ' 95, extract damper 205, mixing box 10, and extra flow drop 10 + 300 - 150 = 160,
                ' which raises both pressure controller setpoints further down.
                dNomdp = d1 * 2 / 3 - 5
                dImdp = d2 * 2 / 3 + 5
                dflowimdp = (dNomdp + 5) / 10
                flowNomDP = dflowimdp + d2 - d1
            End If

            ' The GUID of the system created here is copied onto this object on the next line;
            ' that copy is what lets RetreieveResults accept this system later.
            Dim tpdSystem As TPD.System = plant.AddSystem
            ' kludge to get this working 
            GUID = tpdSystem.GUID
            tpdSystem.Name = TypeStr + " - " + Name
            Dim tpdJunc1 As TPD.Junction = tpdSystem.AddJunction
            Dim tpdJunc2 As TPD.Junction = tpdSystem.AddJunction

            ' Each central component exports itself into the system and is cast to its network
            ' type. The two dampers, the zone and the junctions are created directly because no
            ' component here stands for them.
            Dim tpdExchanger As TPD.Exchanger = CType(Exchanger.Export(tpdSystem, True), TPD.Exchanger)
            Dim tpdFANfresh As TPD.Fan = CType(FreshAirFan.Export(tpdSystem, True), TPD.Fan)
            Dim tpdFANextract As TPD.Fan = CType(ExtractFan.Export(tpdSystem, True), TPD.Fan)
            Dim tpdDAMPInn As TPD.Damper = tpdSystem.AddDamper
            Dim tpdDAMPext As TPD.Damper = tpdSystem.AddDamper
            Dim tpdZONE As TPD.SystemZone = tpdSystem.AddSystemZone
            Dim tpdOPT As TPD.Optimiser = CType(Optimiser.Export(tpdSystem, True), TPD.Optimiser)
            Dim tpdCircJunction As TPD.Junction = tpdSystem.AddJunction
            Dim tpdHEATcc As TPD.HeatingCoil = CType(HeatingCoil.Export(tpdSystem, True), TPD.HeatingCoil)
            Dim tpdCOOLcc As TPD.CoolingCoil = CType(CoolingCoil.Export(tpdSystem, True), TPD.CoolingCoil)
            Dim tpdPreHeat As TPD.HeatingCoil = Nothing
            Dim DuctZneIn As TPD.Duct
            Dim ductDamperIn As TPD.Duct
            ' These positions only lay out the schematic; the ducts below, not the coordinates,
            ' define where air flows.
            tpdJunc1.SetPosition(100, 110)
            tpdJunc2.SetPosition(100, 190)
            tpdExchanger.SetPosition(160, 100)
            tpdOPT.SetPosition(240, 100)
            tpdHEATcc.SetPosition(350, 100)
            tpdCOOLcc.SetPosition(310, 100)
            tpdFANfresh.SetPosition(390, 100)
            tpdFANextract.SetPosition(380, 240)
            tpdDAMPInn.SetPosition(530, 90)
            tpdDAMPext.SetPosition(530, 240)
            tpdZONE.SetPosition(630, 80)
            tpdCircJunction.SetPosition(240, 200)
            ' Extract-side items are drawn right to left because return air runs back from the
            ' zone toward the exchanger.
            tpdFANextract.SetDirection(TPD.tpdDirection.tpdDirRightToLeft)
            tpdDAMPext.SetDirection(TPD.tpdDirection.tpdDirRightToLeft)
            tpdJunc2.SetDirection(TPD.tpdDirection.tpdDirRightToLeft)
            tpdCircJunction.SetDirection(TPD.tpdDirection.tpdDirBottomToTop)

            ' The central supply damper takes the nominal drop, the extract damper the other
            ' share, and the mixing box the flow drop from the split above.
            tpdDAMPInn.DesignPressureDrop = dNomdp
            tpdDAMPext.DesignPressureDrop = dImdp
            tpdOPT.DesignPressureDrop = dflowimdp
            ' Offcoil limits come from the zones. Cooling may not go below the lowest upper limit
            ' minus the coil's DeltaT, and heating may not go above the highest lower limit plus
            ' its DeltaT. With 24, 21 and both DeltaT at 6, the cooling minimum is 18 and the
            ' heating maximum 27.
            tpdCOOLcc.MinimumOffcoil.Value = lowestUpperLimit - CoolingCoil.DeltaT
            tpdHEATcc.MaximumOffcoil.Value = highestLowerLimit + HeatingCoil.DeltaT
            ' With cooling option 1, the fixed minimum is replaced by a multiplying table on
            ' design reduction: at 0.5 it is raised by DehumDewpoint, and at 0.6 it returns to the
            ' plain value. With 24, DeltaT 6 and the default 5.0, the points are 23 and 18.
            If CoolingCoil.UsesExtraOption(1) Then
                tpdCOOLcc.MinimumOffcoil.ClearModifiers()
                Dim mt As TPD.ProfileDataModifierTable = tpdCOOLcc.MinimumOffcoil.AddModifierTable
                mt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierOperationMultiply
                mt.Clear()
                mt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableDesignReduction)
                mt.AddPoint(0.5, lowestUpperLimit - CoolingCoil.DeltaT + CoolingCoil.DehumDewpoint)
                mt.AddPoint(0.6, lowestUpperLimit - CoolingCoil.DeltaT)
            End If

            ' When enabled, the pre-heat coil is placed between the inlet junction and the
            ' exchanger's first port; otherwise the inlet duct goes straight to the exchanger.
            If PreHeatCoil.Enabled = True Then
                tpdPreHeat = CType(PreHeatCoil.Export(tpdSystem, True), TPD.HeatingCoil)
                tpdPreHeat.SetPosition(130, 100)
                tpdSystem.AddDuct(tpdJunc1, 1, tpdPreHeat, 1)
                tpdSystem.AddDuct(tpdPreHeat, 1, tpdExchanger, 1)
            Else
                tpdSystem.AddDuct(tpdJunc1, 1, tpdExchanger, 1)
            End If
            ' The supply path runs in order through the exchanger, mixing box, cooling coil,
            ' heating coil, supply fan, supply damper and zone. DuctZneIn and ductDamperIn are
            ' kept because controllers sense on them later.
            tpdSystem.AddDuct(tpdExchanger, 1, tpdOPT, 1)
            tpdSystem.AddDuct(tpdOPT, 1, tpdCOOLcc, 1)
            tpdSystem.AddDuct(tpdCOOLcc, 1, tpdHEATcc, 1)
            DuctZneIn = tpdSystem.AddDuct(tpdHEATcc, 1, tpdFANfresh, 1)
            ductDamperIn = tpdSystem.AddDuct(tpdFANfresh, 1, tpdDAMPInn, 1)
            tpdSystem.AddDuct(tpdDAMPInn, 1, tpdZONE, 1)

            ' The return path runs from the zone to the extract damper, the extract fan and the
            ' circulation junction. That junction feeds both the exchanger's second port and the
            ' mixing box's second port, and the exchanger's second port then exhausts to the
            ' outlet junction. ductZneOut is kept for the extract pressure sensor.
            Dim ductZneOut As TPD.Duct = tpdSystem.AddDuct(tpdZONE, 1, tpdDAMPext, 1)
            ductZneOut.AddNode(680, 110)
            ductZneOut.AddNode(680, 260)
            tpdSystem.AddDuct(tpdDAMPext, 1, tpdFANextract, 1)
            tpdSystem.AddDuct(tpdFANextract, 1, tpdCircJunction, 1).AddNode(250, 250)
            tpdSystem.AddDuct(tpdCircJunction, 1, tpdExchanger, 2)
            tpdSystem.AddDuct(tpdCircJunction, 1, tpdOPT, 2)
            tpdSystem.AddDuct(tpdExchanger, 2, tpdJunc2, 1)

            ' controllers
            Dim ctrlHeatingCoilMin As TPD.Controller = tpdSystem.AddController
            ' Each controller is created and named here, then positioned, wired with arcs,
            ' configured and given day types further down.
            ctrlHeatingCoilMin.Name = RM.GetString("LBL_HeatMin")
            Dim ctrlHeatingCoilGroup As TPD.Controller = tpdSystem.AddController
            ctrlHeatingCoilGroup.Name = RM.GetString("LBL_HeatGroup")
            Dim ctrlCoolingCoilMin As TPD.Controller = tpdSystem.AddController
            ctrlCoolingCoilMin.Name = RM.GetString("LBL_CoolMin")
            Dim ctrlCoolingCoilGroup As TPD.Controller = tpdSystem.AddController
            ctrlCoolingCoilGroup.Name = RM.GetString("LBL_CoolGroup")
            Dim ctrlFanPresure As TPD.Controller = tpdSystem.AddController
            ctrlFanPresure.Name = RM.GetString("LBL_FanPresure")

            Dim ctrlextractPresure As TPD.Controller = tpdSystem.AddController
            ctrlextractPresure.Name = RM.GetString("LBL_ExtractPresure")

            Dim ctrlPassThrough As TPD.Controller = tpdSystem.AddController
            ctrlPassThrough.Name = RM.GetString("LBL_PassThrough")
            Dim ctrlHeating As TPD.Controller = tpdSystem.AddController
            ctrlHeating.Name = RM.GetString("LBL_Heating")
            Dim ctrlCooling As TPD.Controller = tpdSystem.AddController
            ctrlCooling.Name = RM.GetString("LBL_Cooling")
            Dim ctrlNotCooling As TPD.Controller = tpdSystem.AddController
            ctrlNotCooling.Name = RM.GetString("LBL_NotCooling")
            Dim ctrlMinman As TPD.Controller = tpdSystem.AddController
            ctrlMinman.Name = RM.GetString("LBL_HeatingMin")
            Dim ctrlMax As TPD.Controller = tpdSystem.AddController
            ctrlMax.Name = RM.GetString("LBL_Max")

            ctrlHeatingCoilMin.SetPosition(370, 180)
            ctrlHeatingCoilGroup.SetPosition(540, 180)
            ctrlCoolingCoilMin.SetPosition(330, 200)
            ctrlCoolingCoilGroup.SetPosition(570, 200)
            ctrlFanPresure.SetPosition(440, 140)
            ctrlextractPresure.SetPosition(460, 280)

            ctrlPassThrough.SetPosition(320, 30)
            ctrlHeating.SetPosition(600, 140)
            ctrlCooling.SetPosition(620, 160)
            ctrlNotCooling.SetPosition(510, 160)
            ctrlMinman.SetPosition(570, 140)
            ctrlMax.SetPosition(540, 140)

            ' Each coil's Min or Max controller drives the coil and chains to its zone-group
            ' thermostat, which senses the zone.
            ctrlHeatingCoilMin.AddControlArc(tpdHEATcc).AddNode(360, 190)
            ctrlHeatingCoilMin.AddChainArc(ctrlHeatingCoilGroup).AddNode(380, 190)
            ctrlCoolingCoilMin.AddControlArc(tpdCOOLcc).AddNode(320, 210)
            ctrlCoolingCoilMin.AddChainArc(ctrlCoolingCoilGroup).AddNode(340, 210)

            ctrlFanPresure.AddControlArc(tpdFANfresh).AddNode(410, 150)
            ctrlextractPresure.AddControlArc(tpdFANextract).AddNode(420, 290)

            ctrlPassThrough.AddControlArc(tpdExchanger).AddNode(180, 40)
            ' ctrlMinman chains the heating thermostat and the not-cooling sensor. ctrlMax chains
            ' the cooling thermostat and ctrlMinman and drives the central supply damper, so the
            ' damper follows the result of these Max and Min combinations.
            ctrlMinman.AddChainArc(ctrlHeating).AddNode(580, 150)
            ctrlMinman.AddChainArc(ctrlNotCooling).AddNode(580, 170)
            ctrlMax.AddChainArc(ctrlCooling).AddNode(550, 170)
            ctrlMax.AddChainArc(ctrlMinman).AddNode(550, 150)
            ctrlMax.AddControlArc(tpdDAMPInn)

            ' Several controllers sense port 1 of the system zone. The extract pressure sensor
            ' reads the return duct and the not-cooling sensor reads the duct after the supply
            ' fan, each on its own fixed sensor port.
            Dim ctrlHeatingCoilGroupSensorArc As TPD.SensorArc = ctrlHeatingCoilGroup.AddSensorArcToComponent(tpdZONE, 1)
            ctrlHeatingCoilGroupSensorArc.AddNode(645, 190)
            Dim ctrlCoolingCoilGroupSensorArc As TPD.SensorArc = ctrlCoolingCoilGroup.AddSensorArcToComponent(tpdZONE, 1)
            ctrlCoolingCoilGroupSensorArc.AddNode(645, 210)
            Dim ctrlextractPresureSensorArc As TPD.SensorArc = ctrlextractPresure.AddSensorArc(ductZneOut)
            ctrlextractPresureSensorArc.SensorPort = 778
            ctrlextractPresureSensorArc.AddNode(630, 290)
            Dim ctrlCoolingSensorArc As TPD.SensorArc = ctrlCooling.AddSensorArcToComponent(tpdZONE, 1)
            ctrlCoolingSensorArc.AddNode(645, 170)
            Dim ctrlHeatingSensorArc As TPD.SensorArc = ctrlHeating.AddSensorArcToComponent(tpdZONE, 1)
            ctrlHeatingSensorArc.AddNode(645, 150)
            Dim ctrlNotCoolingSensorArc As TPD.SensorArc = ctrlNotCooling.AddSensorArc(ductDamperIn)
            ctrlNotCoolingSensorArc.SensorPort = 875
            Dim ctrlPassThroughSensorArc As TPD.SensorArc = ctrlPassThrough.AddSensorArc(DuctZneIn)
            ctrlPassThroughSensorArc.AddNode(380, 40)
            ' On the heating coil side, a Min controller sits over a group thermostat on the
            ' zones' lower limit. Under LCUKBR that thermostat uses -0.25 rather than 0.0, with
            ' 0.5 as the band.
            ctrlHeatingCoilMin.ControlType = TPD.tpdControlType.tpdControlTypeMin
            ctrlHeatingCoilGroup.SensorArc1 = ctrlHeatingCoilGroupSensorArc
            If LCUKBR() Then
                SetupASCtrl(ctrlHeatingCoilGroup, CtrlSetup.ThermLL, -0.25, 0.5)
            Else
                SetupASCtrl(ctrlHeatingCoilGroup, CtrlSetup.ThermLL, 0.0, 0.5)
            End If
            ' The cooling side mirrors heating with a Max controller and the upper limit; under
            ' LCUKBR the offset is +0.25 instead of 0.0.
            ctrlCoolingCoilMin.ControlType = TPD.tpdControlType.tpdControlTypeMax
            ctrlCoolingCoilGroup.SensorArc1 = ctrlCoolingCoilGroupSensorArc
            If LCUKBR() Then
                SetupASCtrl(ctrlCoolingCoilGroup, CtrlSetup.ThermUL, 0.25, 0.5)
            Else
                SetupASCtrl(ctrlCoolingCoilGroup, CtrlSetup.ThermUL, 0.0, 0.5)
            End If
            ' These two stay Nothing unless supply fan option 1 is on, and every later use of them
            ' sits behind the same test.
            Dim ctrlMinFreshFanEx As TPD.Controller = Nothing
            Dim ctrlMinFreshAir As TPD.Controller = Nothing
            ' With supply fan option 1, the supply fan no longer senses duct pressure.
            ' ctrlFanPresure becomes proportional over a new Max controller chained to ctrlMax,
            ' and an extra zone sensor of VAV damper type, with setpoint 0, band 2 and negative
            ' gradient, is chained under ctrlMax.
            If FreshAirFan.UsesExtraOption(1) Then
                ctrlMinFreshAir = tpdSystem.AddController
                ctrlMinFreshAir.Name = RM.GetString("LBL_MinFreshAir")
                ctrlMinFreshAir.SetPosition(580, 120)
                Dim ctrlMinFreshAirSA As TPD.SensorArc = ctrlMinFreshAir.AddSensorArcToComponent(tpdZONE, 1)
                ctrlMinFreshAirSA.AddNode(640, 130)
                ctrlMinFreshAir.SensorArc1 = ctrlMinFreshAirSA
                ctrlMax.AddChainArc(ctrlMinFreshAir)
                ctrlMinFreshAir.SensorType = TPD.tpdSensorType.tpdSensorVAVDampers
                ctrlMinFreshAir.Setpoint = 0
                ctrlMinFreshAir.Band = 2
                ctrlMinFreshAir.Gradient = -1
                ctrlMinFreshFanEx = tpdSystem.AddController
                ctrlMinFreshFanEx.AddChainArc(ctrlMax).AddNode(480, 150)
                ctrlMinFreshFanEx.ControlType = TPD.tpdControlType.tpdControlTypeMax
                ctrlMinFreshFanEx.SetPosition(470, 140)
                ctrlFanPresure.AddChainArc(ctrlMinFreshFanEx).AddNode(450, 150)
                ctrlFanPresure.ControlType = TPD.tpdControlType.tpdControlTypeProportional
                ctrlFanPresure.Setpoint = 0.99
                ctrlFanPresure.Band = 0.09
                ctrlFanPresure.Gradient = 1
                ctrlFanPresure.Min = 0.1
                ctrlFanPresure.Max = 1.0
            Else
                ' Without option 1, the supply fan holds pressure in the duct after it. The
                ' setpoint is the supply damper drop plus the flow drop plus 5, for example 195 +
                ' 0 + 5 = 200 in the first pressure case, with band 5 and negative gradient.
                Dim ctrlFanPresureSensorArc As TPD.SensorArc = ctrlFanPresure.AddSensorArc(ductDamperIn)
                ctrlFanPresureSensorArc.AddNode(490, 150)
                ctrlFanPresure.SensorArc1 = ctrlFanPresureSensorArc
                SetupASCtrl(ctrlFanPresure, CtrlSetup.Press, dNomdp + flowNomDP + 5, 5)
                ctrlFanPresure.Gradient = -1
            End If
            ctrlextractPresure.SensorArc1 = ctrlextractPresureSensorArc
            ' The extract fan holds return-duct pressure at the flow drop plus 10, with positive
            ' gradient. That gives 10 when supply pressure is higher, or 170 when extract is 300
            ' and supply 150.
            SetupASCtrl(ctrlextractPresure, CtrlSetup.Press, flowNomDP + 10, 5)
            ctrlextractPresure.Gradient = 1
            ctrlMax.ControlType = TPD.tpdControlType.tpdControlTypeMax
            ctrlMinman.ControlType = TPD.tpdControlType.tpdControlTypeMin
            ctrlHeating.SensorArc1 = ctrlHeatingSensorArc
            If LCUKBR() Then
                SetupASCtrl(ctrlHeating, CtrlSetup.ThermLL, -0.25, 0.5)
            Else
                SetupASCtrl(ctrlHeating, CtrlSetup.ThermLL, 0.0, 0.5)
            End If
            ctrlCooling.SensorArc1 = ctrlCoolingSensorArc
            If LCUKBR() Then
                SetupASCtrl(ctrlCooling, CtrlSetup.ThermUL, 0.25, 0.5)
            Else
                SetupASCtrl(ctrlCooling, CtrlSetup.ThermUL, 0.0, 0.5)
            End If
            ctrlNotCooling.SensorArc1 = ctrlNotCoolingSensorArc
            ' The not-cooling sensor switches one degree below the highest zone lower limit, for
            ' example at 20 when that limit is 21.
            SetupASCtrl(ctrlNotCooling, CtrlSetup.TempLowZero, highestLowerLimit - 1.0, 0.5)
            ctrlPassThrough.SensorArc1 = ctrlPassThroughSensorArc
            ' The pass-through controller relays the supply duct temperature after the heating
            ' coil to the exchanger.
            SetupASCtrl(ctrlPassThrough, CtrlSetup.TempPassThrough, 0, 0.0)
            ' The exchanger flag bit chosen depends only on LCUKBR; any bits already set are kept
            ' by the Or.
            If LCUKBR() Then
                tpdExchanger.Flags = tpdExchanger.Flags Or &H1
            Else
                tpdExchanger.Flags = tpdExchanger.Flags Or &H2
            End If
            ' filterTemp senses the same supply duct as ctrlPassThrough and drives the mixing box.
            Dim filterTemp As TPD.Controller = tpdSystem.AddController
            filterTemp.SetPosition(320, 70)
            Dim filterTempSA As TPD.SensorArc = filterTemp.AddSensorArc(DuctZneIn)
            filterTempSA.AddNode(380, 80)
            filterTemp.AddControlArc(tpdOPT).AddNode(270, 80)
            filterTemp.SensorArc1 = filterTempSA
            ' The filter controller drives the optimiser. It passes temperature through only for
            ' the Optimiser behaviour and otherwise always returns one. Day types are added below
            ' except for a plain mixing box under UKBR.
            If Optimiser.Behaviour = MixingBoxType.Optimiser Then
                SetupASCtrl(filterTemp, CtrlSetup.TempPassThrough, 0, 0.0)
                filterTemp.Name = RM.GetString("LBL_PassThroughOp")
            Else
                SetupASCtrl(filterTemp, CtrlSetup.AlwaysReturnOne, 0, 0)
            End If
            ' Day types are indexed from 1 to the count, so a calendar with no day types leaves
            ' every controller without one. Otherwise each controller gets every day type.
            Dim dayCount As Integer = plant.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            For idx = 1 To dayCount
                 Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(idx)
                ctrlHeatingCoilMin.AddDayType(dayType)
                ctrlHeatingCoilGroup.AddDayType(dayType)
                ctrlCoolingCoilMin.AddDayType(dayType)
                ctrlCoolingCoilGroup.AddDayType(dayType)
                ctrlPassThrough.AddDayType(dayType)
                ctrlFanPresure.AddDayType(dayType)
                ctrlextractPresure.AddDayType(dayType)
                ctrlHeating.AddDayType(dayType)
                ctrlCooling.AddDayType(dayType)
                ctrlNotCooling.AddDayType(dayType)
                ctrlMinman.AddDayType(dayType)
                ctrlMax.AddDayType(dayType)
                ' filterTemp is left without day types only when LCUKBR holds and the mixing box
                ' behaviour is MixingBox.
                If Not (LCUKBR() AndAlso Optimiser.Behaviour = MixingBoxType.MixingBox) Then
                    filterTemp.AddDayType(dayType)
                End If
                If FreshAirFan.UsesExtraOption(1) Then
                    ctrlMinFreshFanEx.AddDayType(dayType)
                    ctrlMinFreshAir.AddDayType(dayType)
                End If
            Next
            ' The group template is the supply damper and the zone together with the zone-facing
            ' controllers; the network repeats these once per member.
            Dim tempL1(1) As TPD.SystemComponent
            tempL1(0) = tpdDAMPInn
            tempL1(1) = tpdZONE
            Dim tempL2(6) As TPD.Controller
            tempL2(0) = ctrlHeatingCoilGroup
            tempL2(1) = ctrlCoolingCoilGroup
            tempL2(2) = ctrlCooling
            tempL2(3) = ctrlHeating
            tempL2(4) = ctrlNotCooling
            tempL2(5) = ctrlMinman
            tempL2(6) = ctrlMax
            ' ReDim Preserve grows the array from seven to eight entries so the extra zone sensor
            ' is repeated with the group.
            If FreshAirFan.UsesExtraOption(1) Then
                ReDim Preserve tempL2(7)
                tempL2(7) = ctrlMinFreshAir
            End If

            Dim tempGGRZNE As TPD.ComponentGroup = tpdSystem.AddGroup(tempL1, tempL2)
            ' Multiplicity equals the member count, giving one group copy per member; with no
            ' members the loop below does nothing.
            tempGGRZNE.SetMultiplicity(Members.Count)
            For Each m As sysFATVAVMember In Members

                m.Damper.Name = FmtStr("FMT_NameDamper", m.Zone.Name)
                ' Group components are fetched by position. For member index i the damper is 2 +
                ' 2i + 1 and the zone 2 + 2i + 2, so member 0 uses 3 and 4 and member 1 uses 5 and
                ' 6. The order of Members must therefore match the group copies.
                Dim tpdZneDamp As TPD.Damper = CType(m.Damper.Export(tempGGRZNE.GetComponent(2 + Members.IndexOf(m) * 2 + 1), False), TPD.Damper)

                Dim tpdZneZone As TPD.SystemZone = m.Zone.Export(tempGGRZNE.GetComponent(2 + Members.IndexOf(m) * 2 + 2), False, Optimiser, FreshAirFan)

                ' A fan coil unit is built on the spot from the member's terminal fan and radiator
                ' and exported into the member's zone; it is not stored on the member.
                Dim tptZNEfanCoil As TPD.FanCoilUnit = CType(New compFanCoilUnit(m, m.TerminalFan, m.Radiator, Nothing, ZoneCompPositionType.Terminal).Export(tpdZneZone, True), TPD.FanCoilUnit)
                ' When the central cooling coil has a design condition, it is added to the fan
                ' coil's heating duty.
                If CoolingCoil.DesignCondition IsNot Nothing Then tptZNEfanCoil.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)

                ' Damper capacity is the zone's floor area, taken from its load in the energy
                ' centre; the design drop matches the central supply damper.
                tpdZneDamp.Capacity = m.Zone.GetZoneLoad(tpdSystem.GetPlantRoom.GetEnergyCentre).FloorArea

                tpdZneDamp.DesignPressureDrop = dNomdp
                tpdZneDamp.MinimumFlowType = TPD.tpdFlowRateType.tpdFRZoneDensity
                ' Under LCUKBR, the null design condition is removed from both duties and the
                ' damper uses the member's own maximum and minimum volume flows. Otherwise the
                ' null condition is added, and for a sized fan the zone flow is sized from the
                ' member's heating and cooling DeltaT.
                If LCUKBR() Then
                    tptZNEfanCoil.CoolingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                    tptZNEfanCoil.HeatingDuty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                    tpdZneDamp.DesignFlowType = TPD.tpdFlowRateType.tpdFRVolume
                    tpdZneDamp.DesignFlowRate.Value = m.Damper.MaxFlowRate
                    tpdZneDamp.MinimumFlowType = TPD.tpdFlowRateType.tpdFRVolume
                    tpdZneDamp.MinimumFlowRate.Value = m.Damper.MinFlowRate
                Else
                    tptZNEfanCoil.CoolingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                    tptZNEfanCoil.HeatingDuty.AddDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
                    If m.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                        tpdZneZone.FlowRate.SizeValue1 = m.HeatingCoil.DeltaT
                        tpdZneZone.FlowRate.SizeValue2 = m.CoolingCoil.DeltaT
                    End If
                End If
            Next

            ' Multiplicity and description are applied after the groups, as plain copies of this
            ' object's values.
            tpdSystem.Multiplicity = Multiplicity
            tpdSystem.Description = Description

            ' Under LCUKBR, the extract damper design flow equals the supply fan flow and both
            ' fans' minimum flows equal the mixing box minimum fresh air. Otherwise the minimum
            ' flows use the facility location type and the design flows use the design type.
            If LCUKBR() Then
                tpdDAMPext.DesignFlowType = TPD.tpdFlowRateType.tpdFRVolume
                tpdDAMPext.DesignFlowRate.Value = FreshAirFan.FlowRate
                tpdFANfresh.MinimumFlowType = TPD.tpdFlowRateType.tpdFRVolume
                tpdFANfresh.MinimumFlowRate.Value = Optimiser.MinFreshAir
                tpdFANextract.MinimumFlowType = TPD.tpdFlowRateType.tpdFRVolume
                tpdFANextract.MinimumFlowRate.Value = Optimiser.MinFreshAir
            Else
                tpdOPT.MinFreshAirType = TPD.tpdFlowRateType.tpdFRFacilityLocation
                tpdFANfresh.MinimumFlowType = TPD.tpdFlowRateType.tpdFRFacilityLocation
                tpdFANextract.MinimumFlowType = TPD.tpdFlowRateType.tpdFRFacilityLocation
                tpdFANfresh.DesignFlowType = TPD.tpdFlowRateType.tpdFRDesign
                tpdFANextract.DesignFlowType = TPD.tpdFlowRateType.tpdFRDesign
                tpdDAMPext.DesignFlowType = TPD.tpdFlowRateType.tpdFRDesign
                tpdOPT.DesignFlowType = TPD.tpdFlowRateType.tpdFRDesign
            End If


        End Sub

        ''' <summary>
        ''' The schedule is always attached in on/off mode and then removed again when the mixing
        ''' box behaviour is MixingBox.
        ''' </summary>
        Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
            Optimiser.TPDObject.SetSchedule(sched)
            Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserScheduleModeOnOff
            If Optimiser.Behaviour = MixingBoxType.MixingBox Then
                Optimiser.TPDObject.RemoveSchedule()
            End If
        End Sub

        ''' <summary>
        ''' Builds a copy in the given model. The new system's default components are replaced by
        ''' clones, zones are mapped through the dictionary by GUID, and every member is rebuilt
        ''' from the original member for the same zone. The dcs and grps dictionaries are passed to
        ''' every component clone.
        ''' </summary>
        Overrides Function Clone(ByVal model As Model, ByVal zones As System.Collections.Generic.Dictionary(Of String, Zone), ByVal grps As Generic.Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim _sys As New sysFATVAV(model)
        _sys.Description = Description
        _sys.Multiplicity = Multiplicity
        _sys.Name = Name
        ' The GUID is copied too, so the copy matches the same exported system in
        ' RetreieveResults.
        _sys.GUID = GUID
        _sys.ExcludeFromExport = ExcludeFromExport
        _sys.ExtractFan = CType(ExtractFan.Clone(_sys, dcs, grps), compFan)
        _sys.FreshAirFan = CType(FreshAirFan.Clone(_sys, dcs, grps), compFan)
        _sys.Exchanger = CType(Exchanger.Clone(_sys, dcs, grps), compExchanger)
        _sys.Optimiser = CType(Optimiser.Clone(_sys, dcs, grps), compOptimiser)
        _sys.HeatingCoil = CType(HeatingCoil.Clone(_sys, dcs, grps), compHeatCoil)
        _sys.CoolingCoil = CType(CoolingCoil.Clone(_sys, dcs, grps), compCoolCoil)
        _sys.PreHeatCoil = CType(PreHeatCoil.Clone(_sys, dcs, grps), compPreHeat)
        ' Needed because the constructor listed its own default components; without this call
        ' Components would hold the discarded defaults.
        _sys.InitComponents()
        ' Zones are looked up by GUID in the supplied dictionary, which must therefore hold an
        ' entry for every zone of this system.
        Dim lst As New ObjectModel.Collection(Of Zone)
            For Each z As Zone In Me.Zones
                lst.Add(zones(z.GUID))
            Next
            ' Assigning through the setter creates one default member per zone, which the loop
            ' below then fills in.
            _sys.Zones = lst
            For Each m As sysFATVAVMember In _sys.Members
                ' Each new member is matched to the original by its zone GUID, since the mapped
                ' zone carries the same GUID.
                Dim mOrig As sysFATVAVMember = CType(FindMemberByGUID(m.Zone.GUID), sysFATVAVMember)
                m.Description = mOrig.Description
                m.Radiator = CType(mOrig.Radiator.Clone(m, dcs, grps), compHeatCoil)
                m.Damper = CType(mOrig.Damper.Clone(m, dcs, grps), compDamper)
                m.TerminalFan = CType(mOrig.TerminalFan.Clone(m, dcs, grps), compFan)
                ' The zone is pointed at the copy explicitly, after the setter has already done
                ' so.
                m.Zone.System = _sys

                ' The original member copies its extra extract options onto the new member, using
                ' the same dictionaries.
                mOrig.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)

                ' Refreshes the member's component list after its components were replaced.
                m.InitComponents()
            Next
            ' The regulations object is cloned only when present; otherwise the copy keeps
            ' whatever its constructor left.
            If RegsObject IsNot Nothing Then _sys.RegsObject = RegsObject.Clone(model)

        Return _sys

    End Function


    ''' <summary>
    ''' Captures supply fan, extract fan, exchanger and terminal fan settings so
    ''' ApplyPropertyTransferStore can copy them onto a system. The first member stands in for all
    ''' terminal fans.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then
            Me.PropertyTransferStore = New PropertyTransferStore
        End If
        Try
            ' The first member is read before anything else. With no members, Item(0) throws,
            ' nothing is marked as set, and the base version runs instead.
            Dim firstMember As sysFATVAVMember = CType(Me.Members.Item(0), sysFATVAVMember)
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = Me.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = Me.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor
            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = Me.Exchanger.LatentEfficiency
            Me.PropertyTransferStore.TerminalFanSet = True
            ' Only the flow value that matches the terminal fan type is stored: air changes, flow
            ' per floor area, or absolute flow. A Sized fan stores none of them and keeps only its
            ' type.
            If firstMember.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                Me.PropertyTransferStore.TerminalFanFlowRateACH = firstMember.TerminalFan.FlowRateACH
            ElseIf firstMember.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                Me.PropertyTransferStore.TerminalFanFlowPerArea = firstMember.TerminalFan.FlowRatePerMetreSq
            ElseIf firstMember.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                Me.PropertyTransferStore.TerminalFanFlowRate = firstMember.TerminalFan.FlowRate
            End If
            Me.PropertyTransferStore.TerminalFanSFP = firstMember.TerminalFan.SFP
            Me.PropertyTransferStore.TerminalFanHeatGain = firstMember.TerminalFan.HeatGainFactor
            Me.PropertyTransferStore.TerminalFanFlowSizeType = firstMember.TerminalFan.FanType
            ' AmendForUKBR is applied after all values have been filled.
            If LCUKBR() Then
                Call Me.PropertyTransferStore.AmendForUKBR()
            End If
        Catch ex As Exception
            DBGMSG("Something went wrong")
            ' Any failure, including a member that is not a sysFATVAVMember, falls back to the
            ' base class's store update.
            Call MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Copies each flagged group of values back onto the components; groups whose flag is False are
    ''' left unchanged.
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
                    ' Every member's terminal fan receives the same values.
                    For Each member As sysFATVAVMember In Me.Members
                        member.TerminalFan.SFP = .TerminalFanSFP
                        ' Zero acts as "not set" for the three flow values, so a flow that was
                        ' never stored does not overwrite the fan's current one.
                        If .TerminalFanFlowRateACH <> 0 Then
                            member.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        End If
                        If .TerminalFanFlowRate <> 0 Then
                            member.TerminalFan.FlowRate = .TerminalFanFlowRate
                        End If
                        If .TerminalFanFlowPerArea <> 0 Then
                            member.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        End If
                        member.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        ' The fan type is assigned last, after the flow values.
                        member.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With
        Catch ex As Exception
            DBGMSG("Something went wrong")
            ' Any failure, including a store that was never created, falls back to the base
            ' version; changes already made stay in place.
            Call MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Writes or reads the base data, then the seven components under fixed element names.
    ''' </summary>
    Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("Optimiser", OptimiserField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        ' After a read the fields hold new instances, so InitComponents rebuilds Components from
        ' them; a write needs no rebuild.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Pulls results from the network system back into this object. The system must be the one this
    ''' object exported, matched by the GUID copied in Export.
    ''' </summary>
    Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)
        If tpdSystem.GUID <> GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If
        ' Each member reads heating demand from the network component whose GUID matches its
        ' radiator.
        For Each member As sysFATVAVMember In Members
            member.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(member.Radiator.GUID))
        Next
        ' TryCast gives Nothing when the component is missing or of another type, and in that case
        ' the monthly heating is left unchanged.
        Dim com As TPD.HeatingCoil = TryCast(tpdSystem.GetComponentByGUID(HeatingCoil.GUID), TPD.HeatingCoil)
        If com IsNot Nothing Then
            HeatingCoil.TPDObject = com
            MonthlyAHUHeating = HeatingCoil.getHeatingDemandFromHeatingCoil
        End If

    End Sub

End Class
