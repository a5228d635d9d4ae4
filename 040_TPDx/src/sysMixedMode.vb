' Models a mixed-mode HVAC system where each zone gets its own member holding a full set of
' components, and exports one TPD plant system per member. Assigning zones, through the Zones
' setter or AddZone, keeps Members in step with Zones, so later steps can walk Members and reach
' each zone through its member. Export builds each member's layout, ducts and controllers. Clone
' rebuilds the zone list first so the setter creates empty members, then fills them from the
' source. The property-transfer pair copies the first member's settings into a shared store and
' pushes them back out to every member.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports TPDx.tpdxEnums

Public Class sysMixedMode
    Inherits HVACSystem

    ''' <summary>
    ''' Resource lookup for the localised system label, which Export also uses as the prefix of each
    ''' exported system name.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

#Region "Class Fields"

#End Region

#Region "Properties"

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysMixedMode
        End Get
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_MixedMode")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones As Collection(Of Zone)
        Set(value As Collection(Of Zone))
            ' Hand the list to the base first; the loops below then read it back through Zones.
            MyBase.Zones = value
            ' Walk backwards so removing a member does not shift indices still to be visited;
            ' members whose zone is not in the new list are dropped.
            For i = Me.Members.Count - 1 To 0 Step -1
                ' Members holds the base type, so each entry is cast; an entry of any other type
                ' would throw InvalidCastException here.
                Dim member = DirectCast(Me.Members(i), sysMixedModeMember)
                If Not Zones.Contains(member.Zone) Then
                    Me.Members.Remove(member)
                End If
            Next

            ' Every zone in the new list is claimed by this system and gets a member if none
            ' refers to it yet; the check uses reference identity (Is), so an equal but different
            ' Zone instance counts as unmatched.
            For i = Me.Zones.Count - 1 To 0 Step -1
                Dim _zone As Zone = Me.Zones(i)
                _zone.System = Me

                Dim existingMember As Boolean = False
                For x = 0 To Members.Count - 1
                    If Members(x).Zone Is _zone Then
                        existingMember = True
                        Exit For
                    End If
                Next

                If Not existingMember Then
                    ' Members made here keep whatever components the sysMixedModeMember
                    ' constructor gives; unlike AddZone, nothing is copied from an existing
                    ' member.
                    Dim mbr As New sysMixedModeMember(Me)
                    mbr.Zone = _zone
                    Me.Members.Add(mbr)
                End If
            Next
        End Set
        Get
            Return ZonesField
        End Get
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)

        ' A zone already in the list is ignored, so repeated calls never create duplicate members.
        If Zones.Contains(_zone) Then Return

        Zones.Add(_zone)
        _zone.System = Me

        'create a member as well
        Dim existingMember As Boolean = False
        For i = 0 To Members.Count - 1
            If Members(i).Zone Is _zone Then
                existingMember = True
                Exit For
            End If
        Next
        If Not existingMember Then
            Dim mbr As New sysMixedModeMember(Me)
            mbr.Zone = _zone
            ' When a member exists, the new one starts from copies of the first member's
            ' components so every zone begins with the same plant settings; with no members it
            ' keeps its constructor defaults.
            If Me.Members.Count > 0 Then
                Dim firstMbr = DirectCast(Me.Members.First, sysMixedModeMember)
                mbr.Description = mbr.Description
                ' Each component is cloned with this system as parent and no zone,
                ' design-condition or group maps, so the new member gets its own objects instead
                ' of sharing the first member's.
                mbr.ExtractFan = DirectCast(firstMbr.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                mbr.FreshAirFan = DirectCast(firstMbr.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                mbr.TerminalFan = DirectCast(firstMbr.TerminalFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                mbr.HeatingCoil = DirectCast(firstMbr.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                mbr.CoolingCoil = DirectCast(firstMbr.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing), compCoolCoil)
                mbr.Exchanger = DirectCast(firstMbr.Exchanger.Clone(Me, Nothing, Nothing, Nothing), compExchanger)
                mbr.PreHeatCoil = DirectCast(firstMbr.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing), compPreHeat)
                ' Groups are shared, not cloned: when the first member's fan or coil belongs to an
                ' electrical, heating or cooling group, the copy joins that same group instance.
                If firstMbr.ExtractFan.ElecGroup IsNot Nothing Then mbr.ExtractFan.ElecGroup = firstMbr.ExtractFan.ElecGroup
                If firstMbr.FreshAirFan.ElecGroup IsNot Nothing Then mbr.FreshAirFan.ElecGroup = firstMbr.FreshAirFan.ElecGroup
                If firstMbr.TerminalFan.ElecGroup IsNot Nothing Then mbr.TerminalFan.ElecGroup = firstMbr.TerminalFan.ElecGroup
                If firstMbr.HeatingCoil.HeatingGroup IsNot Nothing Then mbr.HeatingCoil.HeatingGroup = firstMbr.HeatingCoil.HeatingGroup
                If firstMbr.CoolingCoil.CoolGroup IsNot Nothing Then mbr.CoolingCoil.CoolGroup = firstMbr.CoolingCoil.CoolGroup
                If firstMbr.PreHeatCoil.HeatingGroup IsNot Nothing Then mbr.PreHeatCoil.HeatingGroup = firstMbr.PreHeatCoil.HeatingGroup
                ' InitComponents runs only after every component has been replaced; the coil
                ' parents and the zone's system are then pointed at this system again.
                mbr.InitComponents()
                mbr.HeatingCoil.ParentObject = Me
                mbr.CoolingCoil.ParentObject = Me
                mbr.Zone.System = Me
            End If

            ' The member is added whether or not components were copied.
            Me.Members.Add(mbr)
        End If
    End Sub

#End Region

#Region "Custom Assertions"


#End Region

    ''' <summary>
    ''' Adds one TPD system per member to the plant room and records that system's GUID on the
    ''' member, so the number of systems exported equals Members.Count.
    ''' </summary>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        Dim i As Integer


        For Each mbr As sysMixedModeMember In Me.Members
            ' Extract flow is set equal to fresh air flow before export so each system's supply
            ' and extract are balanced; this changes the member itself, not just the exported
            ' copy.
            mbr.ExtractFan.FlowRate = mbr.FreshAirFan.FlowRate
            Dim sys As TPD.System = plant.AddSystem
            mbr.GUID = sys.GUID
            sys.Multiplicity = mbr.Multiplicity

            ' Each component exports itself into sys and returns the TPD object, cast to its
            ' concrete type for positioning, ducting and control links below.
            Dim heatingCoil As TPD.HeatingCoil = CType(mbr.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
            Dim coolingCoil As TPD.CoolingCoil = CType(mbr.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
            Dim exchanger As TPD.Exchanger = CType(mbr.Exchanger.Export(sys, True), TPD.Exchanger)
            Dim SAFan As TPD.Fan = CType(mbr.FreshAirFan.Export(sys, True), TPD.Fan)
            Dim HAFan As TPD.Fan = CType(mbr.ExtractFan.Export(sys, True), TPD.Fan)
            Dim TermFan As TPD.Fan = CType(mbr.TerminalFan.Export(sys, True), TPD.Fan)
            Dim zone As TPD.SystemZone = mbr.Zone.Export(sys, True)


            sys.Name = Me.TypeStr + " - " + mbr.Zone.Name

            '''create junctions
            Dim JC1 As TPD.Junction = sys.AddJunction
            ' From the ducts below: JC1 is the fresh air inlet, JC2 the exhaust outlet, JC3 mixes
            ' supply with recirculated air, and JC4 splits zone return air between recirculation
            ' and extract.
            Dim JC2 As TPD.Junction = sys.AddJunction
            Dim JC3 As TPD.Junction = sys.AddJunction
            Dim JC4 As TPD.Junction = sys.AddJunction

            Dim PreHeatingCoil As TPD.HeatingCoil
            '''create controllers
            Dim clr1 As TPD.Controller = sys.AddController
            ' Eight controllers in all: clr1 and clr2 drive the coils, clr5 drives the exchanger
            ' through clr3 and clr4, and clr11 drives the three fans through clr9 and clr10.
            Dim clr2 As TPD.Controller = sys.AddController
            Dim clr3 As TPD.Controller
            Dim clr4 As TPD.Controller
            Dim clr5 As TPD.Controller
            Dim clrsa1 As TPD.SensorArc
            Dim clrsa2 As TPD.SensorArc
            Dim clrsa3 As TPD.SensorArc
            Dim clrsa4 As TPD.SensorArc
            Dim clrsa5 As TPD.SensorArc
            Dim clrsa6 As TPD.SensorArc
            Dim clr9 As TPD.Controller = sys.AddController
            Dim clr10 As TPD.Controller = sys.AddController
            Dim clr11 As TPD.Controller = sys.AddController
            clr3 = sys.AddController
            clr4 = sys.AddController
            clr5 = sys.AddController


            ' The schematic runs left to right on the upper row from inlet to zone, with the
            ' extract fan and exhaust junction on the lower row near y 190.
            JC1.SetPosition(100, 110)
            JC2.SetPosition(100, 190)
            JC3.SetPosition(360, 100)
            JC4.SetPosition(360, 200)
            heatingCoil.SetPosition(480, 90)
            coolingCoil.SetPosition(440, 90)
            exchanger.SetPosition(160, 100)
            SAFan.SetPosition(240, 100)
            HAFan.SetPosition(240, 190)
            TermFan.SetPosition(520, 90)
            zone.SetPosition(630, 70)

            clr1.SetPosition(480, 50)
            clr2.SetPosition(440, 50)
            clr9.SetPosition(600, 140)
            clr10.SetPosition(600, 170)
            clr11.SetPosition(560, 140)
            clr3.SetPosition(150, 280)
            clr4.SetPosition(380, 280)
            clr5.SetPosition(265, 250)

            HAFan.SetDirection(TPD.tpdDirection.dirLeft)                    'Rotate fan through 180 deg
            JC2.SetDirection(TPD.tpdDirection.dirLeft)                      'Rotate junction through 180 deg
            JC4.SetDirection(TPD.tpdDirection.dirLeft)


            'Add a preheat coil if necessary
            Dim PreHeatingDuct As TPD.Duct


            ' PreHeatingDuct is always the duct feeding exchanger port 1, with or without the
            ' preheat coil, because clr3 senses it later; it must be assigned in both branches.
            If mbr.PreHeatCoil.Enabled Then
                PreHeatingCoil = CType(mbr.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
                PreHeatingCoil.SetPosition(130, 100)
                sys.AddDuct(JC1, 1, PreHeatingCoil, 1)
                PreHeatingDuct = sys.AddDuct(PreHeatingCoil, 1, exchanger, 1)
            Else
                PreHeatingDuct = sys.AddDuct(JC1, 1, exchanger, 1)
            End If
            'Add the ducts
            sys.AddDuct(exchanger, 1, SAFan, 1)
            ' Supply path: exchanger port 1, supply fan, JC3, cooling coil, heating coil, terminal
            ' fan, zone. Return path: zone to JC4, which feeds JC3 for recirculation and the
            ' extract fan, which goes through exchanger port 2 to JC2.
            sys.AddDuct(SAFan, 1, JC3, 1)
            ' duct5 (into the cooling coil) and denom2 (between the two coils) are kept because
            ' clr4 senses both of them.
            Dim duct5 As TPD.Duct = sys.AddDuct(JC3, 1, coolingCoil, 1)
            Dim denom2 As TPD.Duct = sys.AddDuct(coolingCoil, 1, heatingCoil, 1)
            sys.AddDuct(heatingCoil, 1, TermFan, 1)
            sys.AddDuct(TermFan, 1, zone, 1)
            ' The zone-to-JC4 duct gets two bend nodes at x 730, to the right of the zone, so it
            ' routes down to the return row.
            Dim TvSupProbeDuct As TPD.Duct = sys.AddDuct(zone, 1, JC4, 1)
            sys.AddDuct(JC4, 1, JC3, 1)
            sys.AddDuct(JC4, 1, HAFan, 1)
            ' This duct, after the extract fan and before exchanger port 2, is clr3's second
            ' sensor.
            Dim ductHvExhDamper As TPD.Duct = sys.AddDuct(HAFan, 1, exchanger, 2)
            sys.AddDuct(exchanger, 2, JC2, 1)

            'Add nodes to top duct
            TvSupProbeDuct.AddNode(730, 100)
            TvSupProbeDuct.AddNode(730, 210)

            'link controller -> coils
            clr2.AddControlArc(coolingCoil)
            clr1.AddControlArc(heatingCoil)
            clr5.AddControlArc(exchanger)

            'Create interlock type controller
            clr5.AddChainArc(clr3)
            ' clr5 is set to ctChained below, so it acts on the exchanger through the two
            ' controllers chained to it.
            clr5.AddChainArc(clr4)

            ' Both coil controllers sense the zone itself at its port 1.
            clrsa3 = clr2.AddSensorArcToComponent(zone, 1)
            clrsa1 = clr1.AddSensorArcToComponent(zone, 1)
            ' clr3 takes the air entering the exchanger from the inlet side and the extract air
            ' entering it; clr4 takes the air before and after the cooling coil.
            clrsa4 = clr3.AddSensorArc(PreHeatingDuct)
            clrsa2 = clr3.AddSensorArc(ductHvExhDamper)
            clrsa5 = clr4.AddSensorArc(denom2)
            clrsa6 = clr4.AddSensorArc(duct5)

            'Link controller to fans
            clr11.AddControlArc(SAFan)
            clr11.AddControlArc(HAFan)
            clr11.AddControlArc(TermFan)

            ' clr11 is chained as well, so it drives supply, extract and terminal fans together
            ' from clr9 and clr10, which both sense the zone.
            clr11.AddChainArc(clr9)
            clr11.AddChainArc(clr10)

            Dim clrsa7 As TPD.SensorArc = clr9.AddSensorArcToComponent(zone, 1)
            Dim clrsa8 As TPD.SensorArc = clr10.AddSensorArcToComponent(zone, 1)

            ' Gradients come in opposite pairs: clr2 and clr10 use +1, clr1 and clr9 use -1, each
            ' over a band of 1 with output kept between 0 and 1.
            clr11.ControlType = TPD.tpdControlType.ctChained
            clr2.Band = 1.0#
            clr2.ControlType = TPD.tpdControlType.ctRHLimitedMaxTemp
            clr2.Gradient = 1.0#
            clr2.Max = 1.0#
            clr2.Min = 0.0#
            clr2.SensorArc1 = clrsa3
            clr2.SensorType = CType(8, TPD.tpdSensorType)
            clr2.SensorPresetType = TPD.tpdSensorPresetType.spHeatSAT
            clr1.Band = 1.0#
            clr1.ControlType = TPD.tpdControlType.ctRHLimitedMaxTemp
            clr1.Gradient = -1.0#
            clr1.Max = 1.0#
            clr1.Min = 0.0#
            clr1.SensorArc1 = clrsa1
            clr1.SensorType = CType(8, TPD.tpdSensorType)
            clr1.SensorPresetType = TPD.tpdSensorPresetType.spCoolSAT
            clr10.Band = 1.0#
            clr10.ControlType = TPD.tpdControlType.ctRHLimitedMaxTemp
            clr10.Gradient = 1.0#
            clr10.Max = 1.0#
            clr10.Min = 0.0#
            clr10.SensorArc1 = clrsa8
            clr10.SensorType = CType(8, TPD.tpdSensorType)
            clr10.SensorPresetType = TPD.tpdSensorPresetType.spHeatSAT
            clr9.Band = 1.0#
            clr9.ControlType = TPD.tpdControlType.ctRHLimitedMaxTemp
            clr9.Gradient = -1.0#
            clr9.Max = 1.0#
            clr9.Min = 0.0#
            clr9.SensorArc1 = clrsa7
            clr9.SensorType = CType(8, TPD.tpdSensorType)
            clr9.SensorPresetType = TPD.tpdSensorPresetType.spCoolSAT
            clr5.ControlType = TPD.tpdControlType.ctChained
            ' clr3 and clr4 are both two-position heating controls that differ only in setpoint (1
            ' against 0) and in the pair of sensor arcs each reads.
            clr3.ControlType = TPD.tpdControlType.ctHeating2Position
            clr3.Setpoint = 1.0#
            clr3.Band = 1.0#
            clr3.Gradient = 1.0#
            clr3.Max = 1.0#
            clr3.Min = 0.0#
            clr3.SensorArc1 = clrsa4
            clr3.SensorArc2 = clrsa2
            clr3.SensorType = TPD.tpdSensorType.stTemperature
            clr4.ControlType = TPD.tpdControlType.ctHeating2Position
            clr4.Setpoint = 0.0#
            clr4.Band = 1.0#
            clr4.Gradient = 1.0#
            clr4.Max = 1.0#
            clr4.Min = 0.0#
            clr4.SensorArc1 = clrsa5
            clr4.SensorArc2 = clrsa6
            clr4.SensorType = TPD.tpdSensorType.stTemperature

            'Add daytypes to controllers
            Dim dayType As TPD.PlantDayType
            Dim dayTypeCount As Integer
            ' Day types are fetched by index from 1 up to the count; with a count of zero no
            ' controller receives a day type.
            dayTypeCount = doc.EnergyCentre.GetCalendar.GetDayTypeCount()
            For i = 1 To dayTypeCount
                dayType = doc.EnergyCentre.GetCalendar.GetDayType(i)
                ' Each of the eight controllers gets every day type, e.g. three day types mean 24
                ' AddDayType calls for this member.
                CType(clr1, TPD.IController).AddDayType(dayType)
                CType(clr2, TPD.IController).AddDayType(dayType)
                CType(clr9, TPD.IController).AddDayType(dayType)
                CType(clr10, TPD.IController).AddDayType(dayType)
                CType(clr11, TPD.IController).AddDayType(dayType)
                CType(clr3, TPD.IController).AddDayType(dayType)
                CType(clr4, TPD.IController).AddDayType(dayType)
                CType(clr5, TPD.IController).AddDayType(dayType)
            Next

            'set the UKBR flag
            If (tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = RegsType.NI) Then
                ' The condenser-unit flag is OR-ed in only for UKBR Studio runs under NI
                ' regulations, so any flags already set on the exchanger stay.
                exchanger.Flags = exchanger.Flags Or TPD.tpdExchangerFlag.exhCondenserUnit
            End If

            ' The sizing adjustments below apply only when the client is not UKBR Studio.
            If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then

                ' A sized terminal fan sizes on sensible load, and the zone's flow sizing takes
                ' the fan's SizingDeltaT for both sizing values.
                If mbr.TerminalFan.FanType = FanType.Sized Then
                    TermFan.DesignFlowType = TPD.tpdFlowRateType.ftSensible
                    CType(zone.FlowRate, TPD.ISizedFlowVariable).SizeValue1 = mbr.TerminalFan.SizingDeltaT
                    CType(zone.FlowRate, TPD.ISizedFlowVariable).SizeValue2 = mbr.TerminalFan.SizingDeltaT
                End If

                ' A sized fresh air fan makes both supply and extract fans size on total flow,
                ' consistent with the equal flow rates set at the top of the loop.
                If mbr.FreshAirFan.FanType = FanType.Sized Then
                    SAFan.DesignFlowType = TPD.tpdFlowRateType.ftTotal
                    HAFan.DesignFlowType = TPD.tpdFlowRateType.ftTotal
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Deep-copies the system against zones already cloned and keyed by the original zones' GUIDs;
    ''' a GUID missing from that dictionary makes the indexer throw KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newObj As New sysMixedMode
        newObj.Description = Description
        newObj.Multiplicity = Multiplicity
        newObj.Name = Name
        newObj.GUID = GUID
        newObj.ExcludeFromExport = ExcludeFromExport

        'Create the new zones list
        Dim zc As Collection(Of Zone) = New Collection(Of Zone)
        For Each z In Me.Zones
            zc.Add(zones(z.GUID))
        Next
        ' Assigning through the Zones setter creates one default member per zone in newObj, which
        ' the loop below then fills.
        newObj.Zones = zc

        For Each mbr1 As sysMixedModeMember In newObj.Members
            ' The source member is looked up from the new member's zone GUID; each component is
            ' then cloned with newObj as parent plus the design-condition and group maps, so
            ' copies can point at the cloned conditions and groups.
            Dim mbr2 As sysMixedModeMember = FindMemberByGUID(mbr1.Zone.GUID)
            mbr1.Description = mbr2.Description
            mbr1.ExtractFan = DirectCast(mbr2.ExtractFan.Clone(newObj, Nothing, dcs, grps), compFan)
            mbr1.FreshAirFan = DirectCast(mbr2.FreshAirFan.Clone(newObj, Nothing, dcs, grps), compFan)
            mbr1.TerminalFan = DirectCast(mbr2.TerminalFan.Clone(newObj, Nothing, dcs, grps), compFan)
            mbr1.HeatingCoil = DirectCast(mbr2.HeatingCoil.Clone(newObj, Nothing, dcs, grps), compHeatCoil)
            mbr1.CoolingCoil = DirectCast(mbr2.CoolingCoil.Clone(newObj, Nothing, dcs, grps), compCoolCoil)
            mbr1.Exchanger = DirectCast(mbr2.Exchanger.Clone(newObj, Nothing, dcs, grps), compExchanger)
            mbr1.PreHeatCoil = DirectCast(mbr2.PreHeatCoil.Clone(newObj, Nothing, dcs, grps), compPreHeat)
            ' As in AddZone, InitComponents runs after all components are replaced and before the
            ' parent links are reset.
            mbr1.InitComponents()
            mbr1.HeatingCoil.ParentObject = newObj
            mbr1.CoolingCoil.ParentObject = newObj
            mbr1.Zone.System = newObj

        Next
        ' RegsObject is copied only when set; otherwise the clone keeps its default.
        If RegsObject IsNot Nothing Then newObj.RegsObject = RegsObject.Clone
        Return newObj
    End Function

    ''' <summary>
    ''' Fills the shared store from the first member only; other members are not read, so differing
    ''' settings across zones are represented by member 0.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()

        Try

            ' If there is no member at index 0 or any read fails, the catch hands the whole job to
            ' the base implementation.
            Dim mbr As sysMixedModeMember = DirectCast(Me.Members(0), sysMixedModeMember)

            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = mbr.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = mbr.FreshAirFan.HeatGainFactor

            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = mbr.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = mbr.ExtractFan.HeatGainFactor

            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = mbr.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = mbr.Exchanger.LatentEfficiency

            Me.PropertyTransferStore.TerminalFanSet = True
            ' Exactly one terminal flow figure is stored, chosen by fan type (ACH, per area, or
            ' absolute); a sized fan stores none, and FanType is recorded so Apply can restore the
            ' mode.
            If mbr.TerminalFan.FanType = FanType.AirChangesPerHour Then
                Me.PropertyTransferStore.TerminalFanFlowRateACH = mbr.TerminalFan.FlowRateACH
            ElseIf mbr.TerminalFan.FanType = FanType.LitrePerSecPerMetreSq Then
                Me.PropertyTransferStore.TerminalFanFlowPerArea = mbr.TerminalFan.FlowRatePerMetreSq
            ElseIf mbr.TerminalFan.FanType <> FanType.Sized Then
                Me.PropertyTransferStore.TerminalFanFlowRate = mbr.TerminalFan.FlowRate
            End If
            Me.PropertyTransferStore.TerminalFanSFP = mbr.TerminalFan.SFP
            Me.PropertyTransferStore.TerminalFanHeatGain = mbr.TerminalFan.HeatGainFactor
            Me.PropertyTransferStore.TerminalFanFlowSizeType = mbr.TerminalFan.FanType
            ' Under UKBR Studio the store is amended after it has been filled.
            If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If
        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the store back to every member, one component group at a time, each only when its Set
    ''' flag is true.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Dim pt As PropertyTransferStore

        Try
            pt = PropertyTransferStore

            If pt.SupplyFanSet Then
                For Each mbr As sysMixedModeMember In Me.Members
                    mbr.FreshAirFan.SFP = pt.SupplyFanSFP
                    mbr.FreshAirFan.HeatGainFactor = pt.SupplyFanHeatGain
                Next
            End If
            If pt.ExtractFanSet Then
                For Each mbr As sysMixedModeMember In Me.Members
                    mbr.ExtractFan.SFP = pt.ExtractFanSFP
                    mbr.ExtractFan.HeatGainFactor = pt.ExtractFanHeatGain
                Next
            End If
            If pt.ExchangerSet Then
                For Each mbr As sysMixedModeMember In Me.Members
                    mbr.Exchanger.SensibleEfficiency = pt.ExchangerSensEff
                    mbr.Exchanger.LatentEfficiency = pt.ExchangerLateEff
                Next
            End If
            If pt.TerminalFanSet Then
                For Each mbr As sysMixedModeMember In Me.Members
                    mbr.TerminalFan.SFP = pt.TerminalFanSFP
                    ' A numeric value used as a condition is true when non-zero, so a stored zero
                    ' leaves the member's flow value untouched; e.g. ACH 0 and flow rate 150
                    ' update only FlowRate.
                    If pt.TerminalFanFlowRateACH Then
                        mbr.TerminalFan.FlowRateACH = pt.TerminalFanFlowRateACH
                    End If
                    If pt.TerminalFanFlowRate Then
                        mbr.TerminalFan.FlowRate = pt.TerminalFanFlowRate
                    End If
                    If pt.TerminalFanFlowPerArea Then
                        mbr.TerminalFan.FlowRatePerMetreSq = pt.TerminalFanFlowPerArea

                    End If
                    mbr.TerminalFan.HeatGainFactor = pt.TerminalFanHeatGain
                    ' Heat gain and fan type are applied whenever the terminal fan block runs,
                    ' regardless of which flow values were non-zero.
                    mbr.TerminalFan.FanType = pt.TerminalFanFlowSizeType
                Next
            End If

        Catch ex As Exception
            ' A failure part way through falls back to the base implementation; members already
            ' updated keep their new values.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' The base reads or writes the data; after a read, InitComponents is run on this system, while
    ''' a write needs no extra step here.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        Select Case node.Type
            Case XmlWrapper.WRType.Read
                InitComponents()
        End Select

    End Sub
End Class
