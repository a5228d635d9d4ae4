''' <summary>
''' Class to model a sysFancoilHeatingOnly type HVAC system.
''' </summary>
Public Class sysFancoilHeatingOnly
    Inherits HVACSystem
    ''' <summary>
    ''' Passes the model straight to HVACSystem; members are created only when zones arrive through
    ''' the Zones setter or AddZone.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)
    End Sub
    ''' <summary>
    ''' Fixed system type that identifies this class; the Browsable(False) attribute keeps it out of
    ''' the property grid.
    ''' </summary>
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFancoilHeatingOnly
        End Get
    End Property
    ''' <summary>
    ''' Type string for GUI display - used for component creation.
    ''' </summary>
    ''' <returns></returns>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            ' Localised label read from the resource manager; both Export paths also use it as the
            ' prefix of the TPD system name.
            Return RM.GetString("LBL_FancoilHeatingOnly")
        End Get
    End Property
    ''' <summary>
    ''' If True one ECVAV control generated for the system.  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ECVAVField As Boolean = False
    ''' <summary>
    ''' When True, each export adds one extra controller that drives the terminal fan from a sensor
    ''' on the system zone. In ExportOther that controller is also placed in the component group.
    ''' The value is saved by Serialise and copied by Clone.
    ''' </summary>
    <OurCategory("LBL_System")> _
    Public Property ECVAV() As Boolean
        Get
            Return Me.ECVAVField
        End Get
        Set
            Me.ECVAVField = Value
        End Set
    End Property
    ''' <summary>
    ''' Zones can be added by just adding to the collection.  This overrides
    ''' the HVACSystem property to ensure existing members are kept etc.
    ''' </summary>
    ''' <remarks>
    ''' This is to allow the same code to be used in the property grid
    ''' </remarks>
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of TPDx2021.Zone)
        Get
            ' Returns the base collection itself, so code that adds to it directly bypasses the
            ' member syncing done by the setter and by AddZone.
            Return MyBase.ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of TPDx2021.Zone))
            MyBase.Zones = value
            Dim mem As sysFancoilHeatingOnlyMember

            ' First pass drops any member whose zone is not in the new collection. It walks
            ' backwards so that removing an item does not shift an unvisited index; for example,
            ' with members [A,B,C] and only C's zone kept, B and then A are removed.
            For i As Integer = Me.Members.Count - 1 To 0 Step -1
                mem = Me.Members(i)
                If Not Zones.Contains(mem.Zone) Then Me.Members.Remove(mem)
            Next

            ' Second pass gives each zone a back reference to this system and creates a default
            ' member for any zone that has none. The match is by reference, so a different Zone
            ' object with the same GUID still counts as unmatched.
            For i As Integer = Me.Zones.Count - 1 To 0 Step -1
                Dim zon As Zone = Zones(i)
                zon.System = Me
                Dim found As Boolean = False
                For j As Integer = 0 To Me.Members.Count - 1
                    If Object.ReferenceEquals(Me.Members(j).Zone, zon) Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    Dim newMem As New sysFancoilHeatingOnlyMember(Me)
                    newMem.Zone = zon
                    Me.Members.Add(newMem)
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Does nothing if the zone is already in Zones. A new member copies its component settings
    ''' from the first existing member, so zones added later start out like the first one.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            ' Looks for a member that already points at this zone, by reference, so a second
            ' member is never created for the same zone.
            Dim mZoneFound As Boolean = False
            For i = 0 To Members.Count - 1
                If Object.ReferenceEquals(Members(i).Zone, _zone) Then
                    mZoneFound = True
                    Exit For
                End If
            Next
            If mZoneFound = False Then
                Dim mem As New sysFancoilHeatingOnlyMember(Me)
                mem.Zone = _zone
                If Members.Count > 0 Then
                    Dim exampleMem As sysFancoilHeatingOnlyMember = Members.First
                    mem.Description = mem.Description
                    ' Components are cloned with Nothing for the design-condition and group
                    ' lookups. The group links are then copied by reference on the following
                    ' lines, so the new member joins the same electrical and heating groups as the
                    ' template member.
                    mem.ExtractFan = exampleMem.ExtractFan.Clone(mem, Nothing, Nothing)
                    mem.FreshAirFan = exampleMem.FreshAirFan.Clone(mem, Nothing, Nothing)
                    mem.TerminalFan = exampleMem.TerminalFan.Clone(mem, Nothing, Nothing)
                    mem.HeatingCoil = exampleMem.HeatingCoil.Clone(mem, Nothing, Nothing)
                    mem.Exchanger = exampleMem.Exchanger.Clone(mem, Nothing, Nothing)
                    mem.PreHeatCoil = exampleMem.PreHeatCoil.Clone(mem, Nothing, Nothing)
                    If exampleMem.ExtractFan.ElecGroup IsNot Nothing Then mem.ExtractFan.ElecGroup = exampleMem.ExtractFan.ElecGroup
                    If exampleMem.FreshAirFan.ElecGroup IsNot Nothing Then mem.FreshAirFan.ElecGroup = exampleMem.FreshAirFan.ElecGroup
                    If exampleMem.TerminalFan.ElecGroup IsNot Nothing Then mem.TerminalFan.ElecGroup = exampleMem.TerminalFan.ElecGroup
                    If exampleMem.HeatingCoil.HeatingGroup IsNot Nothing Then mem.HeatingCoil.HeatingGroup = exampleMem.HeatingCoil.HeatingGroup
                    If exampleMem.PreHeatCoil.HeatingGroup IsNot Nothing Then mem.PreHeatCoil.HeatingGroup = exampleMem.PreHeatCoil.HeatingGroup
                    ' Runs after every component has been assigned, so that initialisation sees
                    ' the cloned parts rather than the defaults from the constructor.
                    mem.InitComponents()
                    mem.Zone.System = Me
                End If
                ' Runs whether or not a template member existed. When the system has no members
                ' yet, the new member keeps its default components.
                Me.Members.Add(mem)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Export method to export this sytem to TPD.
    ''' </summary>
    ''' <param name="plant">The TPD PlantRoom object onto which to write this sytem</param>
    ''' <remarks></remarks>
    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        ' Chooses the layout: under the UK BR condition each member becomes its own TPD system;
        ' otherwise one TPD system holds a component group that repeats once per member.
        If LCUKBR() Then ExportUKBR(plant) Else ExportOther(plant)
    End Sub
    ''' <summary>
    ''' UK BR ready implementation of Export method.
    ''' </summary>
    ''' <param name="plant">The TPD PlantRoom object onto which to write this sytem</param>
    ''' <remarks></remarks>
    Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)
        ' Builds one complete TPD system per member. The member receives the new system's GUID,
        ' and the member's Multiplicity, not the system's, goes onto the TPD system. The name
        ' joins TypeStr with the zone name.
        For Each mem As sysFancoilHeatingOnlyMember In Members
            ' Extract flow is forced to equal fresh-air flow before either fan is exported, so
            ' both fans in the layout carry the same specified flow.
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
            Dim tpdSystem As TPD.System = plant.AddSystem
            mem.GUID = tpdSystem.GUID
            tpdSystem.Multiplicity = mem.Multiplicity
            tpdSystem.Name = TypeStr & " - " & mem.Zone.Name

            Dim junction3 As TPD.Junction = tpdSystem.AddJunction
            Dim junction4 As TPD.Junction = tpdSystem.AddJunction
            Dim junction5 As TPD.Junction = tpdSystem.AddJunction
            Dim junction13 As TPD.Junction = tpdSystem.AddJunction
            ' The member's own components are exported with True, which here creates new
            ' components in tpdSystem. Compare ExportOther, where False writes onto existing group
            ' copies.
            Dim heatingCoil2 As TPD.HeatingCoil = mem.HeatingCoil.Export(tpdSystem, True)
            Dim heatrecovery As TPD.Exchanger = mem.Exchanger.Export(tpdSystem, True)
            Dim fan1 As TPD.Fan = mem.FreshAirFan.Export(tpdSystem, True)
            Dim fan2 As TPD.Fan = mem.ExtractFan.Export(tpdSystem, True)
            Dim fan3 As TPD.Fan = mem.TerminalFan.Export(tpdSystem, True)
            Dim systemZone1 As TPD.SystemZone = mem.Zone.Export(tpdSystem, True, Nothing, Nothing)
            ' The fixed coordinates only set the diagram layout. The air path itself is defined by
            ' the AddDuct calls below.
            junction3.SetPosition(100, 110)
            junction4.SetPosition(100, 190)
            junction5.SetPosition(360, 100)
            junction13.SetPosition(360, 200)
            heatingCoil2.SetPosition(480, 90)
            heatrecovery.SetPosition(160, 100)
            fan1.SetPosition(240, 100)
            fan2.SetPosition(240, 190)
            fan3.SetPosition(520, 90)
            systemZone1.SetPosition(630, 70)
            ' The extract fan and the return junctions point the negative way because the return
            ' leg runs right to left in the diagram.
            fan2.SetDirection(TPD.tpdDirection.dirNEG)
            junction4.SetDirection(TPD.tpdDirection.dirNEG)
            junction13.SetDirection(TPD.tpdDirection.dirNEG)
            ' Controllers
            Dim controller1 As TPD.Controller = tpdSystem.AddController
            controller1.SetPosition(590, 130)
            'Components
            Dim heatingCoil1 As TPD.HeatingCoil = tpdSystem.AddHeatingCoil
            heatingCoil1.SetPosition(210, 100)
            heatingCoil1.Setpoint.Value = 16.49
            ' These three calls can overwrite each other, so the last non-null group wins, in the
            ' order electrical, then fuel, then heating group.
            If mem.HeatingCoil.ElecGroup IsNot Nothing Then heatingCoil1.SetHeatingGroup(mem.HeatingCoil.ElecGroup.TPDObject)
            If mem.HeatingCoil.FuelGroup IsNot Nothing Then heatingCoil1.SetHeatingGroup(mem.HeatingCoil.FuelGroup.TPDObject)
            If mem.HeatingCoil.HeatingGroup IsNot Nothing Then heatingCoil1.SetHeatingGroup(mem.HeatingCoil.HeatingGroup.TPDObject)
            heatingCoil1.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableNone
            'Ducts & Control Arcs
            tpdSystem.AddDuct(junction3, 1, heatrecovery, 1)
            tpdSystem.AddDuct(heatrecovery, 1, heatingCoil1, 1)
            tpdSystem.AddDuct(heatingCoil1, 1, fan1, 1)
            tpdSystem.AddDuct(fan1, 1, junction5, 1)
            tpdSystem.AddDuct(junction5, 1, heatingCoil2, 1)
            tpdSystem.AddDuct(heatingCoil2, 1, fan3, 1)
            tpdSystem.AddDuct(fan3, 1, systemZone1, 1)
            ' The zone-to-junction13 duct is kept so that bend nodes can be added to route it
            ' around the diagram.
            Dim Duct1 As TPD.Duct = tpdSystem.AddDuct(systemZone1, 1, junction13, 1)
            tpdSystem.AddDuct(junction13, 1, junction5, 1)
            tpdSystem.AddDuct(junction13, 1, fan2, 1)
            tpdSystem.AddDuct(fan2, 1, heatrecovery, 2)
            tpdSystem.AddDuct(heatrecovery, 2, junction4, 1)
            'Control arcs
            Duct1.AddNode(730, 100)
            Duct1.AddNode(730, 210)
            ' controller1 drives the member heating coil from a sensor on the zone. The ThermLL
            ' setup values are passed through to SetupASCtrl unchanged.
            Dim controlArc31 As TPD.ControlArc = controller1.AddControlArc(heatingCoil2)
            controlArc31.AddNode(490, 140)
            Dim sensorArc4 As TPD.SensorArc = controller1.AddSensorArcToComponent(systemZone1, 1)
            sensorArc4.AddNode(645, 140)
            controller1.SensorArc1 = sensorArc4
            SetupASCtrl(controller1, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
            heatrecovery.Flags = heatrecovery.Flags Or 1 'Extract temp
            ' Day types are indexed from 1 to GetDayTypeCount. Each controller must be given every
            ' plant day type, or it would not act on days that are left out.
            For i As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
                controller1.AddDayType(dayType)
            Next
            ' The optional ECVAV controller modulates the terminal fan from the same zone sensor,
            ' with its own setup values. It is given all day types in the same way as controller1.
            If Me.ECVAV Then
                Dim controller As TPD.Controller = tpdSystem.AddController
                controller.SetPosition(620, 150)
                controller.AddControlArc(fan3)
                controller.SensorArc1 = controller.AddSensorArcToComponent(systemZone1, 1)
                SetupASCtrl(controller, tpdxEnums.CtrlSetup.ThermBothL, 0.6, 0.5)
                For i As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                    Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
                    controller.AddDayType(dayType)
                Next i
            End If
        Next
    End Sub
    ''' <summary>
    ''' Export method to export this sytem to TPD
    ''' </summary>
    ''' <param name="plant">The TPD PlantRoom object onto which to write this sytem</param>
    ''' <remarks></remarks>
    Public Sub ExportOther(ByVal plant As TPD.PlantRoom)
        ' Builds a single TPD system for the whole HVAC system and stores its GUID on the system
        ' itself; RetreieveResults later checks against this GUID. At least one member is
        ' required, because the first member is used as the template for the layout.
        Dim tpdSystem As TPD.System = plant.AddSystem
        GUID = tpdSystem.GUID
        tpdSystem.Name = TypeStr & " - " & Name
        Dim mem As sysFancoilHeatingOnlyMember = Members(0)
        Dim junction3 As TPD.Junction = tpdSystem.AddJunction
        Dim junction4 As TPD.Junction = tpdSystem.AddJunction
        Dim junction5 As TPD.Junction = tpdSystem.AddJunction
        Dim junction13 As TPD.Junction = tpdSystem.AddJunction
        ' Apart from the heat recovery unit, the main components are created blank. Per-member
        ' values are written later onto each copy in the component group.
        Dim heatingCoil2 As TPD.HeatingCoil = tpdSystem.AddHeatingCoil
        ' Only the first member's exchanger is exported here; the member loop below does not
        ' export any member's Exchanger.
        Dim heatrecovery As TPD.Exchanger = mem.Exchanger.Export(tpdSystem, True)
        Dim fan1 As TPD.Fan = tpdSystem.AddFan
        Dim fan2 As TPD.Fan = tpdSystem.AddFan
        Dim fan3 As TPD.Fan = tpdSystem.AddFan
        Dim systemZone1 As TPD.SystemZone = tpdSystem.AddSystemZone
        junction3.SetPosition(100, 110)
        junction4.SetPosition(100, 190)
        junction5.SetPosition(360, 100)
        junction13.SetPosition(360, 200)
        heatingCoil2.SetPosition(480, 90)
        heatrecovery.SetPosition(160, 100)
        fan1.SetPosition(240, 100)
        fan2.SetPosition(240, 190)
        fan3.SetPosition(520, 90)
        systemZone1.SetPosition(630, 70)
        fan2.SetDirection(TPD.tpdDirection.dirNEG)
        junction4.SetDirection(TPD.tpdDirection.dirNEG)
        junction13.SetDirection(TPD.tpdDirection.dirNEG)
        ' Controllers
        Dim controller1 As TPD.Controller = tpdSystem.AddController
        Dim controller2 As TPD.Controller = tpdSystem.AddController
        controller1.SetPosition(590, 130)
        controller2.SetPosition(280, 60)
        'Components
        Dim heatingCoil1 As TPD.HeatingCoil = Nothing
        ' The pre-heat coil is included only if the first member enables it. When it is, the coil
        ' goes between junction3 and the heat recovery unit; otherwise junction3 connects straight
        ' to the heat recovery unit.
        If mem.PreHeatCoil.Enabled Then
            heatingCoil1 = mem.PreHeatCoil.Export(tpdSystem, True)
            heatingCoil1.SetPosition(130, 100)
            'Ducts & Control Arcs
            tpdSystem.AddDuct(junction3, 1, heatingCoil1, 1)
            tpdSystem.AddDuct(heatingCoil1, 1, heatrecovery, 1)
        Else
            tpdSystem.AddDuct(junction3, 1, heatrecovery, 1)
        End If
        tpdSystem.AddDuct(heatrecovery, 1, fan1, 1)
        tpdSystem.AddDuct(fan1, 1, junction5, 1)
        tpdSystem.AddDuct(junction5, 1, heatingCoil2, 1)
        ' This supply duct, from the member heating coil to the terminal fan, is kept so
        ' controller2 can place its sensor on it.
        Dim Duct1 As TPD.Duct = tpdSystem.AddDuct(heatingCoil2, 1, fan3, 1)
        tpdSystem.AddDuct(fan3, 1, systemZone1, 1)
        Dim Duct2 As TPD.Duct = tpdSystem.AddDuct(systemZone1, 1, junction13, 1)
        tpdSystem.AddDuct(junction13, 1, junction5, 1)
        tpdSystem.AddDuct(junction13, 1, fan2, 1)
        tpdSystem.AddDuct(fan2, 1, heatrecovery, 2)
        tpdSystem.AddDuct(heatrecovery, 2, junction4, 1)
        'Control arcs
        Duct2.AddNode(730, 100)
        Duct2.AddNode(730, 210)
        Dim controlArc31 As TPD.ControlArc = controller1.AddControlArc(heatingCoil2)
        controlArc31.AddNode(490, 140)
        ' controller2 controls the heat recovery unit from a temperature sensor on Duct1 with a
        ' pass-through setup, so the recovery tracks the air temperature after the heating coil.
        Dim controlArc As TPD.ControlArc = controller2.AddControlArc(heatrecovery)
        controlArc.AddNode(180, 70)
        Dim sensorArc4 As TPD.SensorArc = controller1.AddSensorArcToComponent(systemZone1, 1)
        sensorArc4.AddNode(645, 140)
        controller1.SensorArc1 = sensorArc4
        ' Unlike ExportUKBR, the ThermLL setup here uses 0 instead of -0.25 for its first value.
        SetupASCtrl(controller1, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
        Dim sensorArc1 As TPD.SensorArc = controller2.AddSensorArc(Duct1)
        sensorArc1.AddNode(510, 70)
        controller2.SensorArc1 = sensorArc1
        SetupASCtrl(controller2, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
        ' Both controllers receive every plant day type, counted from 1.
        For i As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
            controller1.AddDayType(dayType)
            controller2.AddDayType(dayType)
        Next i
        Dim controller3 As TPD.Controller = Nothing
        If Me.ECVAV Then
            controller3 = tpdSystem.AddController
            controller3.SetPosition(620, 150)
            controller3.AddControlArc(fan3)
            controller3.SensorArc1 = controller3.AddSensorArcToComponent(systemZone1, 1)
            SetupASCtrl(controller3, tpdxEnums.CtrlSetup.ThermBothL, 0.6, 0.5)
            For i As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
                Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
                controller3.AddDayType(dayType)
            Next i
        End If

        ' The group order matters: the member loop below uses fixed offsets into the group's
        ' copies, so this order must not change without also changing those offsets.
        Dim group3Comp(9) As TPD.SystemComponent
        group3Comp(0) = junction3
        group3Comp(1) = junction4
        group3Comp(2) = junction5
        group3Comp(3) = junction13
        group3Comp(4) = heatingCoil2
        group3Comp(5) = heatrecovery
        group3Comp(6) = fan1
        group3Comp(7) = fan2
        group3Comp(8) = fan3
        group3Comp(9) = systemZone1

        Dim comp1Count As Integer = 10
        ' The pre-heat coil is appended last, so the offsets of the first ten entries stay the
        ' same. Only the stride changes, from 10 to 11.
        If mem.PreHeatCoil.Enabled Then
            ReDim Preserve group3Comp(10)
            group3Comp(10) = heatingCoil1
            comp1Count = 11
        End If
        ' The ECVAV controller is appended only when it was created above, so the controller array
        ' never holds a Nothing entry.
        Dim group3Controller(1) As TPD.Controller
        group3Controller(0) = controller1
        group3Controller(1) = controller2
        If Me.ECVAV Then
            ReDim Preserve group3Controller(2)
            group3Controller(2) = controller3
        End If

        Dim group3 As TPD.ComponentGroup = tpdSystem.AddGroup(group3Comp, group3Controller)
        ' The group is repeated once per member, so each member gets its own copy of every grouped
        ' component and controller.
        group3.SetMultiplicity(Members.Count)
        ' The offsets 5, 7, 8, 9 and 10 match, when counted from 1, the positions of heatingCoil2,
        ' fan1, fan2, fan3 and systemZone1 in group3Comp. For example, the member at index 2 with
        ' pre-heat enabled gets its fresh-air fan at 2*11+7 = 29. The member's data is written
        ' with False onto that existing copy.
        For Each mem2 As sysFancoilHeatingOnlyMember In Members
            mem2.ExtractFan.FlowRate = mem2.FreshAirFan.FlowRate
            mem2.HeatingCoil.Export(group3.GetComponent(Members.IndexOf(mem2) * comp1Count + 5), False)
            Dim tpdFreshAir As TPD.Fan = mem2.FreshAirFan.Export(group3.GetComponent(Members.IndexOf(mem2) * comp1Count + 7), False)
            Dim tpdExtract As TPD.Fan = mem2.ExtractFan.Export(group3.GetComponent(Members.IndexOf(mem2) * comp1Count + 8), False)
            Dim tpdTerminal As TPD.Fan = mem2.TerminalFan.Export(group3.GetComponent(Members.IndexOf(mem2) * comp1Count + 9), False)
            ' The zone export also receives the fresh-air and terminal fans, so the zone can draw
            ' flow information from them.
            Dim tpdZone As TPD.SystemZone = mem2.Zone.Export(group3.GetComponent(Members.IndexOf(mem2) * comp1Count + 10), False, mem2.FreshAirFan, mem2.TerminalFan)
            ' A sized terminal fan lets TPD size the design flow automatically, using the fan's
            ' sizing temperature difference for both zone size values. Any other fan type keeps
            ' its specified flow.
            If mem2.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                tpdTerminal.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateAuto
                tpdZone.FlowRate.SizeValue1 = mem2.TerminalFan.SizingDeltaT
                tpdZone.FlowRate.SizeValue2 = mem2.TerminalFan.SizingDeltaT
            Else
                tpdTerminal.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSpecified
            End If
            tpdTerminal.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateAutoPercent
            ' The fresh-air and extract fans take the match flow type, so their design flow
            ' follows the flow matched elsewhere in the system rather than a value of their own.
            tpdFreshAir.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMatch
            tpdExtract.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMatch
        Next
        ' Here the system's own Multiplicity and Description are used. Per-member repetition comes
        ' from the group multiplicity set above.
        tpdSystem.Multiplicity = Multiplicity
        tpdSystem.Description = Description
    End Sub
    ''' <summary>
    ''' zoneLookup must contain the GUID of every zone in this system, or the lookup throws. GUID,
    ''' name and ECVAV are copied as they are.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zoneLookup As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newSystem As New sysFancoilHeatingOnly(model)
        newSystem.Description = Description
        newSystem.Multiplicity = Multiplicity
        newSystem.Name = Name
        newSystem.GUID = GUID
        newSystem.ExcludeFromExport = ExcludeFromExport
        newSystem.ECVAV = Me.ECVAV
        Dim newSystemZones As New System.Collections.ObjectModel.Collection(Of Zone)
        For index As Integer = 0 To Me.Zones.Count - 1
            Dim zon As Zone = Me.Zones(index)
            newSystemZones.Add(zoneLookup(zon.GUID))
        Next index
        ' Assigning Zones runs the setter, which creates one default member per zone. The loop
        ' below then fills those members in.
        newSystem.Zones = newSystemZones

        For Each newMem As sysFancoilHeatingOnlyMember In newSystem.Members
            ' Each new member is paired with its source member through the zone GUID, because the
            ' new members point at cloned Zone objects.
            Dim mem As sysFancoilHeatingOnlyMember = FindMemberByGUID(newMem.Zone.GUID)
            newMem.Description = mem.Description
            ' The dcs and grps maps let the cloned components point at the cloned design
            ' conditions and groups instead of the originals.
            newMem.ExtractFan = mem.ExtractFan.Clone(newMem, dcs, grps)
            newMem.FreshAirFan = mem.FreshAirFan.Clone(newMem, dcs, grps)
            newMem.TerminalFan = mem.TerminalFan.Clone(newMem, dcs, grps)
            newMem.HeatingCoil = mem.HeatingCoil.Clone(newMem, dcs, grps)
            newMem.Exchanger = mem.Exchanger.Clone(newMem, dcs, grps)
            newMem.PreHeatCoil = mem.PreHeatCoil.Clone(newMem, dcs, grps)
            ' Extra extract options are copied from the source member onto the new member.
            mem.CopyAdditionalExtractOptionsToArgObject(newMem, grps, dcs)
            newMem.InitComponents()
            newMem.Zone.System = newSystem
        Next
        ' The regulations object is cloned only if one exists; otherwise the new system keeps
        ' whatever the constructor gave it.
        If RegsObject IsNot Nothing Then newSystem.RegsObject = RegsObject.Clone(model)
        Return newSystem
    End Function
#Region "Property Transfer"
    ''' <summary>
    ''' Fills the shared transfer store from the first member only. If anything fails, including
    ''' having no members, it falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore
        Try
            Dim mem As sysFancoilHeatingOnlyMember = Members(0)

            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = mem.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = mem.FreshAirFan.HeatGainFactor

            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = mem.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = mem.ExtractFan.HeatGainFactor

            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = mem.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = mem.Exchanger.LatentEfficiency

            Me.PropertyTransferStore.TerminalFanSet = True
            ' Only the flow value that fits the terminal fan type is stored: air changes per hour,
            ' flow per square metre, or plain flow for any other type that is not sized. A sized
            ' fan stores no flow, and the fan type itself is always recorded.
            If mem.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then Me.PropertyTransferStore.TerminalFanFlowRateACH = mem.TerminalFan.FlowRateACH
            If mem.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then Me.PropertyTransferStore.TerminalFanFlowPerArea = mem.TerminalFan.FlowRatePerMetreSq
            If Not mem.TerminalFan.FanType = tpdxEnums.FanType.Sized AndAlso Not mem.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour AndAlso Not mem.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then Me.PropertyTransferStore.TerminalFanFlowRate = mem.TerminalFan.FlowRate
            Me.PropertyTransferStore.TerminalFanSFP = mem.TerminalFan.SFP
            Me.PropertyTransferStore.TerminalFanHeatGain = mem.TerminalFan.HeatGainFactor
            Me.PropertyTransferStore.TerminalFanFlowSizeType = mem.TerminalFan.FanType

            ' Under the UK BR condition, the store then adjusts the values it has just been given.
            If LCUKBR() Then Me.PropertyTransferStore.AmendForUKBR()
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub
    ''' <summary>
    ''' Each Set flag controls whether its group of values is pushed to every member, so a store
    ''' filled only in part leaves the other components unchanged.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Dim pts As PropertyTransferStore
        Try
            pts = Me.PropertyTransferStore
            If pts.SupplyFanSet Then
                For Each mem As sysFancoilHeatingOnlyMember In Members
                    mem.FreshAirFan.SFP = pts.SupplyFanSFP
                    mem.FreshAirFan.HeatGainFactor = pts.SupplyFanHeatGain
                Next
            End If
            If pts.ExtractFanSet Then
                For Each mem As sysFancoilHeatingOnlyMember In Members
                    mem.ExtractFan.SFP = pts.ExtractFanSFP
                    mem.ExtractFan.HeatGainFactor = pts.ExtractFanHeatGain
                Next
            End If
            If pts.ExchangerSet Then
                For Each mem As sysFancoilHeatingOnlyMember In Members
                    mem.Exchanger.SensibleEfficiency = pts.ExchangerSensEff
                    mem.Exchanger.LatentEfficiency = pts.ExchangerLateEff
                Next
            End If
            If pts.TerminalFanSet Then
                For Each mem As sysFancoilHeatingOnlyMember In Members
                    mem.TerminalFan.SFP = pts.TerminalFanSFP
                    ' A stored flow of zero leaves the member's current value alone, so only the
                    ' flow that Update recorded for the fan type gets overwritten.
                    If pts.TerminalFanFlowRateACH = 0 Then
                        'Dont set it and let it carry on down the Else
                    Else
                        mem.TerminalFan.FlowRateACH = pts.TerminalFanFlowRateACH
                    End If
                    If pts.TerminalFanFlowRate = 0 Then
                        'Dont set it and let it carry on down the Else
                    Else
                        mem.TerminalFan.FlowRate = pts.TerminalFanFlowRate
                    End If
                    If pts.TerminalFanFlowPerArea = 0 Then
                        'Dont set it and let it carry on down the Else
                    Else
                        mem.TerminalFan.FlowRatePerMetreSq = pts.TerminalFanFlowPerArea
                    End If
                    mem.TerminalFan.HeatGainFactor = pts.TerminalFanHeatGain
                    ' The fan type is applied after the flow values, so the fan ends up in the
                    ' sizing mode that the store recorded.
                    mem.TerminalFan.FanType = pts.TerminalFanFlowSizeType
                Next
            End If
        Catch
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Base data is handled first and ECVAV after it, so reading and writing use the same order.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("ECVAV", Me.ECVAVField)
        ' After a read, components are initialised only once all their data has been loaded.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
    ''' <summary>
    ''' Retrieves EnergyPlus results and sets any appropriate values owned by the system members in the GUI.
    ''' </summary>
    ''' <param name="tpdSystem">TPD System object corresponding to the results to be used to update this member object</param>
    ''' <remarks></remarks>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' The system-level GUID check matches the GUID that ExportOther stores on the system.
        If tpdSystem.GUID <> Me.GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        For Each mem As sysFancoilHeatingOnlyMember In Members
            ' Each member's heating coil is found in the TPD system by the GUID held on that coil,
            ' and its heating demand results are read from it.
            mem.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(mem.HeatingCoil.GUID))
        Next
    End Sub
End Class
