' Models a zone-by-zone packaged system in which each zone gets its own member, with fans, cooling
' and heating coils, an exchanger, a preheat coil and an optimiser, and reports itself as the
' baseline-1 system type. Every instance of this exact class in a project shares one heat-pump
' cooling circuit and one heating circuit in the plantroom: the first instance creates and
' registers them, later ones borrow them, and only the last one removed takes them out again. The
' Zones setter and AddZone keep exactly one member per zone, and SetupMember stamps fixed sizing
' values and group links onto each member. Export builds one separate TPD system per member, with
' ducts, controllers and day types, and Serialise stores the two shared circuits as indices into
' the plantroom circuit list.
Imports System.ComponentModel

Public Class npoPTAC
    Inherits HVACSystem
    '' Empty constructor for serialisation
    Public Sub New()
    End Sub
    '' Real constructor
    Public Sub New(proj As Model)
        ' The search compares GetType exactly, so subclasses never donate circuits. If another
        ' instance is found, its circuit objects are taken by reference and firstSys stays False,
        ' so no second pair is added to the plantroom.
        Dim firstSys As Boolean = True
        Dim ref1 As RefGroup = Nothing
        Dim hgrp As HeatGroup = Nothing
        For Each sys As HVACSystem In proj.Systems
            If (sys IsNot Me) And sys.GetType() Is GetType(npoPTAC) Then
                firstSys = False
                Dim basesys As npoPTAC = CType(sys, npoPTAC)
                coolCircField = basesys.CoolCircuit
                ref1 = coolCircField.RefrigerantGroup
                heatCircField = basesys.HeatCircuit
                hgrp = heatCircField.HeatGroup
                Exit For
            End If
        Next
        ' Only the first instance builds the shared circuits. The plant sizing fractions of 1.15
        ' for cooling and 1.25 for heating match the coil fractions that SetupMember later writes
        ' onto every member.
        If firstSys Then
            ref1 = New RefGroup
            coolCircField = New hcHeatPump(ref1)
            coolCircField.Locked = True ' Cannot be removed
            coolCircField.RefrigerantGroup.CoolingOnly = True
            proj.Plantroom.Circuits.Add(coolCircField)
            coolCircField.HeatPump.CoolingSizeFraction = 1.15
            coolCircField.HeatPump.HeatingSizeFraction = 1.25
            hgrp = New HeatGroup
            heatCircField = New npoHeating(hgrp, tpdxEnums.FuelType.NaturalGas)
            heatCircField.Locked = True ' Cannot be removed
            proj.Plantroom.Circuits.Add(heatCircField)
        End If
    End Sub
    ''' <summary>
    ''' These references are shared with every other instance of this class, and Clone copies the
    ''' references rather than the circuits. SetupMember, ClearSystem and Export all dereference
    ''' them, so they must be set before any zone is assigned.
    ''' </summary>
    Private coolCircField As hcHeatPump = Nothing
    Private heatCircField As npoHeating = Nothing
    Public ReadOnly Property CoolCircuit As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property
    Public ReadOnly Property HeatCircuit As BaseCircuit
        Get
            Return heatCircField
        End Get
    End Property
    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline1
        End Get
    End Property

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_ASHRAESys1FullName")
        End Get
    End Property
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            ' After the base setter stores the new collection, Members is brought into line in
            ' three passes: drop members whose zone is gone, add members for uncovered zones, then
            ' rerun SetupMember on everything.
            MyBase.Zones = value

            '' Trim out any Members that relate to deleted zones
            Dim mem As npoPTACMember
            Dim z As Zone

            ' The loop walks backwards so that Remove does not shift members that have not been
            ' visited yet.
            For i As Integer = Me.Members.Count - 1 To 0 Step -1
                mem = CType(Me.Members(i), npoPTACMember)
                If Not Me.Zones.Contains(mem.Zone) Then Me.Members.Remove(mem)
            Next
            '' Add any zones that don't currently have a member
            For i As Integer = Me.Zones.Count - 1 To 0 Step -1
                ' Every zone in the collection is repointed at this system, including zones that
                ' already had a member. The inner search is linear, so the cost grows with zones
                ' times members.
                z = Me.Zones.Item(i)
                z.System = Me
                Dim isIn As Boolean = False
                For j As Integer = 0 To Me.Members.Count - 1
                    If Me.Members(j).Zone Is z Then
                        isIn = True
                        Exit For
                    End If
                Next
                If Not isIn Then
                    ' Members created here keep their default components, unlike AddZone, which
                    ' copies components from the first existing member.
                    Dim npm As New npoPTACMember(Me, False)
                    npm.Zone = z
                    Me.Members.Add(npm)
                End If
            Next
            '' Recheck sizing on all members
            For Each mem In Me.Members
                ' This pass overwrites the fixed fields on every member, so any user edits to
                ' those particular values are lost whenever Zones is set.
                SetupMember(mem)
            Next
        End Set
    End Property

    ''' <summary>
    ''' A zone that is already present is ignored, so adding the same zone twice creates no
    ''' duplicate member.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) Then Return
        Zones.Add(_zone)
        _zone.System = Me
        Dim isIn As Boolean = False
        For j As Integer = 0 To Me.Members.Count - 1
            If Me.Members(j).Zone Is _zone Then
                isIn = True
                Exit For
            End If
        Next
        If Not isIn Then
            Dim mem As New npoPTACMember(Me, False)
            mem.Zone = _zone
            ' If there are no members yet, the new member keeps its default components. Otherwise
            ' each component is cloned from the first member without group maps, and group
            ' references are then copied directly where the source has one.
            If Members.Count > 0 Then ' Copy from other member
                Dim firstmem As npoPTACMember = CType(Members.First, npoPTACMember)
                mem.Description = firstmem.Description
                mem.ExtractFan = CType(firstmem.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                mem.FreshAirFan = CType(firstmem.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                mem.HeatingCoil = CType(firstmem.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                mem.CoolingCoil = CType(firstmem.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing), compCoolCoil)
                mem.Exchanger = CType(firstmem.Exchanger.Clone(Me, Nothing, Nothing, Nothing), compExchanger)
                mem.PreHeatCoil = CType(firstmem.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing), compPreHeat)
                If firstmem.ExtractFan.ElecGroup IsNot Nothing Then mem.ExtractFan.ElecGroup = firstmem.ExtractFan.ElecGroup
                If firstmem.FreshAirFan.ElecGroup IsNot Nothing Then mem.FreshAirFan.ElecGroup = firstmem.FreshAirFan.ElecGroup
                If firstmem.HeatingCoil.HeatingGroup IsNot Nothing Then mem.HeatingCoil.HeatingGroup = firstmem.HeatingCoil.HeatingGroup
                If firstmem.CoolingCoil.CoolGroup IsNot Nothing Then mem.CoolingCoil.CoolGroup = firstmem.CoolingCoil.CoolGroup
                If firstmem.PreHeatCoil.HeatingGroup IsNot Nothing Then mem.PreHeatCoil.HeatingGroup = firstmem.PreHeatCoil.HeatingGroup
                mem.InitComponents()
                mem.HeatingCoil.ParentObject = Me
                mem.CoolingCoil.ParentObject = Me
                mem.Zone.System = Me
            End If
            ' SetupMember runs after the copy, so the heating and preheat groups assigned just
            ' above are replaced by the shared heating circuit's group, and the fixed values
            ' override whatever was cloned.
            Members.Add(mem)
            SetupMember(mem)
        End If
    End Sub

    ''' <summary>
    ''' This method needs both circuit fields to be non-null. It links the member's coils to the
    ''' shared refrigerant and heat groups and forces fixed values. The MixingBox behaviour set here
    ''' is what normally sends Export into the PID branch for the optimiser controller.
    ''' </summary>
    Private Sub SetupMember(_mem As npoPTACMember)
        ''' Set basic variables
        _mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
        _mem.HeatingCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.PreHeatCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        _mem.FreshAirFan.SFP = 0.317832
        _mem.ExtractFan.SFP = 0.317832
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
    End Sub

    ''' <summary>
    ''' The shared groups and circuits are removed only when no other system in the global project
    ''' reports sysBaseline1. Systems are matched here by their Type property, not by exact class as
    ''' in the constructor, and the search uses tpdxGlobals.TheProject rather than a passed-in
    ''' project.
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        '' Remove any relevant refrigerant and heating groups (have to be empty)
        Dim first As Boolean = True
        For Each hvacs As HVACSystem In tpdxGlobals.TheProject.Systems
            If Not hvacs Is Me And hvacs.Type = tpdxEnums.SystemType.sysBaseline1 Then
                first = False
                Exit For
            End If
        Next
        If first Then
            ''' Remove any refrigerant group from the lists
            tpdxGlobals.TheProject.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            tpdxGlobals.TheProject.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
            tpdxGlobals.TheProject.Plantroom.Circuits.Remove(heatCircField)
            tpdxGlobals.TheProject.Plantroom.Circuits.Remove(coolCircField)
        End If
    End Sub

    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' The extract fan flow and the optimiser's maximum fresh air are both overwritten with the
        ' fresh air fan flow before each export, so exporting changes the model's members.
        For Each mem As npoPTACMember In Members

            '''Force the extract fan to match the fresh air fan
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
            '' Also make sure the optimiser has a max amount set
            mem.Optimiser.MaxFreshAir = mem.FreshAirFan.FlowRate

            Dim sys As TPD.System = plant.AddSystem()
            ' The member's GUID is replaced with the GUID of the new TPD system, which ties each
            ' member to exactly one exported system, and Multiplicity comes from the member rather
            ' than from the parent system.
            mem.GUID = sys.GUID
            sys.Multiplicity = mem.Multiplicity

            '' Flag this as ashrae baseline 1 system to stop transfer
            sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 1)

            ' Each exported system is named from the resource label plus the zone name, so members
            ' serving identically named zones get identical system names.
            sys.Name = TypeStr & " - " & mem.Zone.Name

            Dim junc1 As TPD.Junction = sys.AddJunction()
            Dim junc2 As TPD.Junction = sys.AddJunction()
            Dim junc3 As TPD.Junction
            Dim opt As TPD.Optimiser = CType(mem.Optimiser.Export(sys, True), TPD.Optimiser)
            junc3 = sys.AddJunction()
            Dim heat As TPD.HeatingCoil = CType(mem.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
            Dim cool As TPD.DXCoil = CType(mem.CoolingCoil.ExportDXCoolingCoil(sys, True), TPD.DXCoil)
            Dim hex As TPD.Exchanger = CType(mem.Exchanger.Export(sys, True), TPD.Exchanger)
            Dim faf As TPD.Fan = CType(mem.FreshAirFan.Export(sys, True), TPD.Fan)
            Dim exf As TPD.Fan = CType(mem.ExtractFan.Export(sys, True), TPD.Fan)
            ' The two assignments that follow derive coil limits from the zone. For example, a
            ' lower limit of 20 and a heating DeltaT of 11 give a maximum heating off-coil of 31,
            ' and an upper limit of 24 and a cooling DeltaT of 11 give a minimum cooling off-coil
            ' of 13.
            Dim sysz As TPD.SystemZone = mem.Zone.Export(sys, True)

            ''HC :_MaximumOffcoil value set in CarbonComponentData
            heat.MaximumOffcoil.Value = mem.Zone.LowerLimit + mem.HeatingCoil.DeltaT

            ''DX coil : MinimumOffcoil value set in ProjElem → DXCoolingCoil
            cool.MinimumOffcoil.Value = mem.Zone.UpperLimit - mem.CoolingCoil.DeltaT

            Dim preheat As TPD.HeatingCoil
            Dim pc As TPD.Controller = sys.AddController()
            Dim cc As TPD.Controller = sys.AddController()
            Dim vc As TPD.Controller
            Dim oc As TPD.Controller = sys.AddController()
            '' Positions
            junc1.SetPosition(100, 110)
            junc2.SetPosition(100, 190)
            opt.SetPosition(260, 100)
            junc3.SetPosition(260, 200)
            heat.SetPosition(380, 100)
            cool.SetPosition(330, 100)
            hex.SetPosition(160, 100)
            faf.SetPosition(450, 100)
            exf.SetPosition(400, 240)
            sysz.SetPosition(630, 80)
            pc.SetPosition(590, 170)
            cc.SetPosition(590, 210)
            oc.SetPosition(350, 40)
            '' Directions
            exf.SetDirection(TPD.tpdDirection.dirLeft)
            junc2.SetDirection(TPD.tpdDirection.dirLeft)
            junc3.SetDirection(TPD.tpdDirection.dirRight)
            '' Interconnections
            If mem.PreHeatCoil.Enabled Then
                ' When preheat is enabled, it sits between the inlet junction and the exchanger's
                ' first port. Otherwise the inlet goes straight to the exchanger.
                preheat = CType(mem.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
                preheat.SetPosition(130, 100)
                sys.AddDuct(junc1, 1, preheat, 1)
                sys.AddDuct(preheat, 1, hex, 1)
            Else
                sys.AddDuct(junc1, 1, hex, 1)
            End If
            ' The supply path runs exchanger, optimiser, cooling coil, heating coil, fresh air
            ' fan, then zone. The extract path runs from the zone through the extract fan to
            ' junc3, which splits to the exchanger's second port and the optimiser's return port,
            ' and the exchanger exhausts to junc2.
            sys.AddDuct(hex, 1, opt, 1)
            sys.AddDuct(opt, 1, cool, 1)
            sys.AddDuct(cool, 1, heat, 1)
            Dim oe As TPD.ControlArc
            Dim oa, ob, hotdriver, cooldriver As TPD.SensorArc
            Dim suptoz As TPD.Duct = sys.AddDuct(heat, 1, faf, 1)
            sys.AddDuct(faf, 1, sysz, 1)
            Dim zoneToExtract As TPD.Duct = sys.AddDuct(sysz, 1, exf, 1)
            sys.AddDuct(exf, 1, junc3, 1).AddNode(270, 250)
            sys.AddDuct(junc3, 1, hex, 2)
            sys.AddDuct(junc3, 1, opt, 2)
            sys.AddDuct(hex, 2, junc2, 1)
            zoneToExtract.AddNode(730, 110)
            zoneToExtract.AddNode(730, 260)
            ' The exchanger is controlled on/off by oc from the supply duct with setpoint 0. The
            ' cooling and heating coils use PID controllers driven by the zone's calculated
            ' signal, with gradients of +1 and -1 respectively and output limited to 0 to 1.
            oe = oc.AddControlArc(hex)
            Dim fmod As TPD.ControlArc = cc.AddControlArc(cool)
            Dim khot As TPD.ControlArc = pc.AddControlArc(heat)
            oa = oc.AddSensorArc(suptoz)
            hotdriver = pc.AddSensorArcToComponent(sysz, 1)
            cooldriver = cc.AddSensorArcToComponent(sysz, 1)
            oe.AddNode(180, 50)
            oa.AddNode(425, 50)
            khot.AddNode(390, 180)
            hotdriver.AddNode(645, 180)
            fmod.AddNode(340, 220)
            cooldriver.AddNode(645, 220)
            cc.Band = 0.5
            cc.ControlType = TPD.tpdControlType.ctPID
            cc.Gradient = 1
            cc.Max = 1
            cc.Min = 0
            cc.SensorArc1 = cooldriver
            cc.SensorType = TPD.tpdSensorType.stRoomCalSignal
            cc.SensorPresetType = TPD.tpdSensorPresetType.sptCooling
            pc.Band = 0.5
            pc.ControlType = TPD.tpdControlType.ctPID
            pc.Gradient = -1
            pc.Max = 1
            pc.Min = 0
            pc.SensorArc1 = hotdriver
            pc.SensorType = TPD.tpdSensorType.stRoomCalSignal
            pc.SensorPresetType = TPD.tpdSensorPresetType.sptHeating
            oc.ControlType = TPD.tpdControlType.ctOnOff
            oc.Setpoint = 0
            oc.SensorArc1 = oa
            vc = sys.AddController()
            vc.SetPosition(350, 70)
            vc.AddControlArc(opt).AddNode(290, 80)
            ob = vc.AddSensorArc(suptoz)
            ob.AddNode(425, 80)
            ' Unless the member's optimiser behaviour is Optimiser, vc is a PID controller whose
            ' Min and Max are both 1, which pins the optimiser output at 1.
            If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                vc.ControlType = TPD.tpdControlType.ctOnOff
            Else
                vc.ControlType = TPD.tpdControlType.ctPID
                vc.Min = 1
                vc.Max = 1
            End If
            vc.Setpoint = 0
            vc.SensorArc1 = ob
            '' Add to Summer, Winter, Neither
            Dim i As Integer
            Dim dt As TPD.PlantDayType
            ' Day types are indexed from 1, and every calendar day type is added to all four
            ' controllers, so they act on every day.
            For i = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
                dt = doc.EnergyCentre.GetCalendar().GetDayType(i)
                pc.AddDayType(dt)
                cc.AddDayType(dt)
                oc.AddDayType(dt)
                vc.AddDayType(dt)
            Next

            '''The following code is required as a result of the connection to Carbon.Compliance
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                ' These sizing settings apply only when the launch client is not UKBRStudio. The
                ' zone's sized flow takes the heating DeltaT and cooling DeltaT as its two size
                ' values, and the fans and optimiser are switched to sized design flow.
                If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then
                    opt.MinFreshAirType = CType(3, TPD.tpdFlowRateType)
                End If
                If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    DirectCast(sysz.FlowRate, TPD.ISizedFlowVariable).SizeValue1 = mem.HeatingCoil.DeltaT
                    DirectCast(sysz.FlowRate, TPD.ISizedFlowVariable).SizeValue2 = mem.CoolingCoil.DeltaT
                    faf.DesignFlowType = TPD.tpdFlowRateType.fltSized
                    exf.DesignFlowType = TPD.tpdFlowRateType.fltSized
                    opt.DesignFlowType = TPD.tpdFlowRateType.fltSized
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The empty constructor is used, so cloning never creates or registers circuits. Instead, the
    ''' circuit references are shared with the source system.
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newsys As New npoPTAC
        newsys.Description = Description
        newsys.Multiplicity = Multiplicity
        newsys.Name = Name
        newsys.GUID = GUID
        newsys.ExcludeFromExport = ExcludeFromExport
        '' Member Zones
        Dim newcol As New Collections.ObjectModel.Collection(Of Zone)
        Dim z As Zone
        For Each z In Me.Zones
            ' Zones are mapped by GUID through the supplied dictionary, and Dictionary.Item throws
            ' KeyNotFoundException for any zone that is missing from it.
            newcol.Add(zones.Item(z.GUID))
        Next
        ' These fields must be set before Zones is assigned, because the setter calls SetupMember,
        ' which reads both circuits.
        newsys.coolCircField = coolCircField
        newsys.heatCircField = heatCircField
        newsys.Zones = newcol
        ' The setter has just created default members. Each one's components are now replaced with
        ' clones from the source member found via its zone's GUID, so the cloned values override
        ' the fixed values from SetupMember.
        For Each mem As npoPTACMember In newsys.Members
            Dim findmem As npoPTACMember = CType(FindMemberByGUID(mem.Zone.GUID), npoPTACMember)
            mem.Description = findmem.Description
            mem.ExtractFan = CType(findmem.ExtractFan.Clone(newsys, Nothing, dcs, grps), compFan)
            mem.FreshAirFan = CType(findmem.FreshAirFan.Clone(newsys, Nothing, dcs, grps), compFan)
            mem.HeatingCoil = CType(findmem.HeatingCoil.Clone(newsys, Nothing, dcs, grps), compHeatCoil)
            mem.CoolingCoil = CType(findmem.CoolingCoil.Clone(newsys, Nothing, dcs, grps), compCoolCoil)
            mem.Exchanger = CType(findmem.Exchanger.Clone(newsys, Nothing, dcs, grps), compExchanger)
            mem.PreHeatCoil = CType(findmem.PreHeatCoil.Clone(newsys, Nothing, dcs, grps), compPreHeat)
            mem.InitComponents()
            mem.HeatingCoil.ParentObject = newsys
            mem.CoolingCoil.ParentObject = newsys
            mem.Zone.System = newsys
        Next
        If Me.RegsObject IsNot Nothing Then
            newsys.RegsObject = Me.RegsObject.Clone
        End If
        Return newsys
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        ' A new empty store is created and nothing is put into it, and applying the store only
        ' discards it.
        PropertyTransferStore = New PropertyTransferStore
    End Sub
    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing

    End Sub
    ''' <summary>
    ''' SetCoolCirc and SetHeatCirc are the callbacks that SerialiseIndex uses to assign the circuit
    ''' once its index has been resolved on read.
    ''' </summary>
    Public Sub SetCoolCirc(y As hcHeatPump)
        coolCircField = y
    End Sub
    Public Sub SetHeatCirc(y As npoHeating)
        heatCircField = y
    End Sub
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' Each circuit is stored as its position in the global plantroom Circuits list, so that
        ' list must be loaded in the same order before systems are read.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", tpdxGlobals.TheProject.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", tpdxGlobals.TheProject.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)
        ' Components are initialised only when reading, after the base data and both circuits have
        ' been restored.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub
End Class
