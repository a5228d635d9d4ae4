''' <summary>
''' Models a heating-only fan coil system in which each zone served gets its own member holding
''' fresh air, extract and terminal fans, a heating coil, an exchanger and a preheat coil. The Zones
''' setter and AddZone keep the member list in step with the zone list, while Clone, the property
''' transfer store methods and Serialise copy, share or reload member data. Export turns the members
''' into TPD plant systems by one of three layouts, chosen by launch client and regulations country.
''' The two UK building regulation layouts make one TPD system per member. The third layout makes a
''' single system whose component group is repeated once per member. The ECVAV flag, saved with the
''' system, adds a terminal fan controller in every layout.
''' </summary>
Public Class sysFancoilHeatingOnly
    Inherits HVACSystem

    ''' <summary>
    ''' Backs ECVAV. It is false unless set or read back by Serialise. When true, each exporter adds
    ''' a controller that drives the terminal fan from the zone sensor.
    ''' </summary>
    Private ECVAVField As Boolean = False
    ''' <summary>
    ''' Resource lookup that supplies the localised label returned by TypeStr.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFancoilHeatingOnly
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            ' Localised display name. The exporters put it in front of each TPD system name, so a
            ' zone called Office gives the label followed by " - Office".
            Return rm.GetString("LBL_FancoilHeatingOnly")
        End Get
    End Property

    <OurCategory("LBL_System")>
    Public Property ECVAV As Boolean
        Get
            Return ECVAVField
        End Get
        Set(value As Boolean)
            ECVAVField = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid. The setter keeps the member list matched to the zone list.
    ''' </summary>
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            ' The base setter stores the new list first, and both loops below then read it back
            ' through the getter.
            MyBase.Zones = value
            ' Members are walked backwards so that removing one does not shift the indices still
            ' to be visited. A member survives only if its zone is in the new list.
            For zn = Members.Count - 1 To 0 Step -1
                Dim mem As sysFancoilHeatingOnlyMember = Members(zn)
                If Zones.Contains(mem.Zone) = False Then
                    Members.Remove(mem)
                End If
            Next
            ' Each zone is pointed at this system, and a zone with no member gets a new one with
            ' constructor defaults. Because the loop runs backwards, new members are appended in
            ' reverse zone order. A zone listed twice finds the member made on its first visit, so
            ' it still gets only one.
            For zn = Zones.Count - 1 To 0 Step -1
                Dim zone As Zone = Zones(zn)
                zone.System = Me
                Dim r As Boolean = False
                For n = 0 To Members.Count - 1
                    If Members(n).Zone Is zone Then
                        r = True
                        Exit For
                    End If
                Next
                If r = False Then
                    Dim mem As New sysFancoilHeatingOnlyMember(Me, False)
                    mem.Zone = zone
                    Members.Add(mem)
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Does nothing if the zone is already listed. Otherwise the zone is attached here, and a
    ''' member is added if none refers to it yet.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Zones.Contains(_zone) = False Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim r As Boolean = False
            For n = 0 To Members.Count - 1
                If Members(n).Zone Is _zone Then
                    r = True
                    Exit For
                End If
            Next
            If r = False Then
                Dim mem As New sysFancoilHeatingOnlyMember(Me, False)
                mem.Zone = _zone
                ' A new member copies the first member's setup, so zones added later match the
                ' existing ones. With no members yet, it keeps the constructor defaults.
                ' Components are cloned with this system as parent and without design condition or
                ' group maps.
                If Members.Count > 0 Then
                    Dim mem0 As sysFancoilHeatingOnlyMember = Members.First
                    mem.Description = mem.Description 'Excluding descriptions for now - usually different descriptions on trans
                    mem.ExtractFan = mem0.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.FreshAirFan = mem0.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.TerminalFan = mem0.TerminalFan.Clone(Me, Nothing, Nothing, Nothing)
                    mem.HeatingCoil = mem0.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mem.Exchanger = mem0.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
                    mem.PreHeatCoil = mem0.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
                    ' Group references are assigned rather than cloned, so the new member shares
                    ' the first member's electrical and heating groups. A null group leaves the
                    ' clone's own value untouched.
                    If mem0.ExtractFan.ElecGroup IsNot Nothing Then
                        mem.ExtractFan.ElecGroup = mem0.ExtractFan.ElecGroup
                    End If
                    If mem0.FreshAirFan.ElecGroup IsNot Nothing Then
                        mem.FreshAirFan.ElecGroup = mem0.FreshAirFan.ElecGroup
                    End If
                    If mem0.TerminalFan.ElecGroup IsNot Nothing Then
                        mem.TerminalFan.ElecGroup = mem0.TerminalFan.ElecGroup
                    End If
                    If mem0.HeatingCoil.HeatingGroup IsNot Nothing Then
                        mem.HeatingCoil.HeatingGroup = mem0.HeatingCoil.HeatingGroup
                    End If
                    If mem0.PreHeatCoil.HeatingGroup IsNot Nothing Then
                        mem.PreHeatCoil.HeatingGroup = mem0.PreHeatCoil.HeatingGroup
                    End If
                    ' Re-run once every component has been replaced, so the member works on the
                    ' new instances. The coil parent and zone system are then pointed back at this
                    ' system.
                    mem.InitComponents()
                    mem.HeatingCoil.ParentObject = Me
                    mem.Zone.System = Me
                End If
                Members.Add(mem)
                'members initialised in constructor
            End If
        End If
    End Sub
    ''' <summary>
    ''' UK building regulations studio launches choose the Northern Ireland layout or the general UK
    ''' layout from the model's regulations country. Every other client uses the grouped layout of
    ''' ExportOther.
    ''' </summary>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Model.RegsCountry = tpdxEnums.RegsType.NI Then
                ExportNIBR(doc, plant)
            Else
                ExportUKBR(doc, plant)
            End If
        Else
            ExportOther(doc, plant)
        End If
    End Sub
    ''' <summary>
    ''' Builds one TPD system per member. Air enters at j1 and passes the exchanger supply side, an
    ''' added coil h2 and the fresh air fan. It mixes at j3, then goes through the member's heating
    ''' coil and terminal fan into the zone. The return at j4 splits: part recirculates to j3, and
    ''' the rest leaves through the extract fan and the exchanger exhaust side to j2.
    ''' </summary>
    Sub ExportNIBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        For Each mem As sysFancoilHeatingOnlyMember In Members
            ' Extract flow is set equal to fresh air flow before the fans are exported, which
            ' overwrites whatever flow the extract fan held.
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
            Dim syst As TPD.System = plant.AddSystem()
            ' The member records the GUID of the TPD system made for it, and the system takes the
            ' member's multiplicity.
            mem.GUID = syst.GUID
            syst.Multiplicity = mem.Multiplicity
            syst.Name = TypeStr & " - " & mem.Zone.Name
            Dim j1 As TPD.Junction = syst.AddJunction()
            Dim j2 As TPD.Junction = syst.AddJunction()
            Dim j3 As TPD.Junction = syst.AddJunction()
            Dim j4 As TPD.Junction = syst.AddJunction()
            ' Model components export themselves into syst and return the TPD objects that are
            ' positioned and wired below.
            Dim h1 As TPD.HeatingCoil = mem.HeatingCoil.Export(syst, True)
            Dim e1 As TPD.Exchanger = mem.Exchanger.Export(syst, True)
            Dim f1 As TPD.Fan = mem.FreshAirFan.Export(syst, True)
            Dim f2 As TPD.Fan = mem.ExtractFan.Export(syst, True)
            Dim f3 As TPD.Fan = mem.TerminalFan.Export(syst, True)
            Dim z As TPD.SystemZone = mem.Zone.Export(syst, True)
            ' These drawing coordinates are shared by all three exporters for the matching
            ' components.
            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            j3.SetPosition(360, 100)
            j4.SetPosition(360, 200)
            h1.SetPosition(480, 90)
            e1.SetPosition(160, 100)
            f1.SetPosition(240, 100)
            f2.SetPosition(240, 190)
            f3.SetPosition(520, 90)
            z.SetPosition(630, 70)
            f2.SetDirection(TPD.tpdDirection.dirDown)
            j2.SetDirection(TPD.tpdDirection.dirDown)
            j4.SetDirection(TPD.tpdDirection.dirDown)
            'Ctrl 1
            Dim ctrl1 As TPD.Controller = syst.AddController()
            ctrl1.SetPosition(590, 130)
            'Heat coil 2
            Dim h2 As TPD.HeatingCoil = syst.AddHeatingCoil()
            h2.SetPosition(210, 100)
            h2.Setpoint.Value = 16.49
            ' Each non-null group of the member's heating coil is applied in turn: electric, then
            ' fuel, then heating. So the heating group is applied last when several are set.
            If mem.HeatingCoil.ElecGroup IsNot Nothing Then
                h2.SetHeatingGroup(mem.HeatingCoil.ElecGroup.TPDObject)
            End If
            If mem.HeatingCoil.FuelGroup IsNot Nothing Then
                h2.SetHeatingGroup(mem.HeatingCoil.FuelGroup.TPDObject)
            End If
            If mem.HeatingCoil.HeatingGroup IsNot Nothing Then
                h2.SetHeatingGroup(mem.HeatingCoil.HeatingGroup.TPDObject)
            End If
            h2.Duty.Type = TPD.tpdSizedVariable.sizeFixed
            'Ducts
            syst.AddDuct(j1, 1, e1, 1)
            syst.AddDuct(e1, 1, h2, 1)
            syst.AddDuct(h2, 1, f1, 1)
            syst.AddDuct(f1, 1, j3, 1)
            syst.AddDuct(j3, 1, h1, 1)
            syst.AddDuct(h1, 1, f3, 1)
            syst.AddDuct(f3, 1, z, 1)
            ' The return duct from the zone to j4 is kept so that two bend nodes can route it down
            ' the right side of the drawing.
            Dim d As TPD.Duct = syst.AddDuct(z, 1, j4, 1)
            syst.AddDuct(j4, 1, j3, 1)
            syst.AddDuct(j4, 1, f2, 1)
            syst.AddDuct(f2, 1, e1, 2)
            syst.AddDuct(e1, 2, j2, 1)
            d.AddNode(730, 100)
            d.AddNode(730, 210)
            'Control arcs and sensor arc
            Dim ca As TPD.ControlArc = ctrl1.AddControlArc(h1)
            ca.AddNode(490, 140)
            Dim sa As TPD.SensorArc = ctrl1.AddSensorArcToComponent(z, 1)
            sa.AddNode(645, 140)
            ctrl1.SensorArc1 = sa
            'Controllers
            tpdxMisc.SetupASCtrl(ctrl1, tpdxEnums.CtrlSetup.ThermLL, 0, 1)
            ' Sets the lowest bit of the exchanger flags and keeps the other bits as they were.
            e1.Flags = e1.Flags Or 1
            ' Every controller gets each day type of the plant's calendar, indexed from 1 up to
            ' the count.
            For dt = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(dt)
                ctrl1.AddDayType(dayType)
            Next
            ' The optional controller drives the terminal fan from the same zone sensor. This
            ' layout has no exchanger controller.
            If ECVAV = True Then
                Dim ctrl As TPD.Controller = syst.AddController()
                ctrl.SetPosition(620, 150)
                ctrl.AddControlArc(f3)
                ctrl.SensorArc1 = ctrl.AddSensorArcToComponent(z, 1)
                tpdxMisc.SetupASCtrl(ctrl, tpdxEnums.CtrlSetup.ThermBothL, 0.6, 0.5)
                For dt = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                    Dim dayType As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(dt)
                    ctrl.AddDayType(dayType)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same per-member layout as ExportNIBR but without the added coil. It adds a preheat coil
    ''' ahead of the exchanger when that coil is enabled, and a second controller on the exchanger.
    ''' </summary>
    Sub ExportUKBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        For Each mem As sysFancoilHeatingOnlyMember In Members
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
            Dim syst As TPD.System = plant.AddSystem()
            mem.GUID = syst.GUID
            syst.Multiplicity = mem.Multiplicity
            syst.Name = TypeStr & " - " & mem.Zone.Name
            Dim j1 As TPD.Junction = syst.AddJunction()
            Dim j2 As TPD.Junction = syst.AddJunction()
            Dim j3 As TPD.Junction = syst.AddJunction()
            Dim j4 As TPD.Junction = syst.AddJunction()
            Dim h1 As TPD.HeatingCoil = mem.HeatingCoil.Export(syst, True)
            Dim e1 As TPD.Exchanger = mem.Exchanger.Export(syst, True)
            Dim f1 As TPD.Fan = mem.FreshAirFan.Export(syst, True)
            Dim f2 As TPD.Fan = mem.ExtractFan.Export(syst, True)
            Dim f3 As TPD.Fan = mem.TerminalFan.Export(syst, True)
            Dim z As TPD.SystemZone = mem.Zone.Export(syst, True)
            Dim ctrl1 As TPD.Controller = syst.AddController
            Dim ctrl2 As TPD.Controller = syst.AddController
            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            j3.SetPosition(360, 100)
            j4.SetPosition(360, 200)
            h1.SetPosition(480, 90)
            e1.SetPosition(160, 100)
            f1.SetPosition(240, 100)
            f2.SetPosition(240, 190)
            f3.SetPosition(520, 90)
            z.SetPosition(630, 70)
            ctrl1.SetPosition(590, 130)
            ctrl2.SetPosition(280, 60)
            f2.SetDirection(TPD.tpdDirection.dirDown)
            j2.SetDirection(TPD.tpdDirection.dirDown)
            j4.SetDirection(TPD.tpdDirection.dirDown)
            'Preheat Coil
            Dim preheat As TPD.HeatingCoil
            ' When enabled, the preheat coil is placed between the inlet junction and the
            ' exchanger. Otherwise the inlet runs straight to the exchanger.
            If mem.PreHeatCoil.Enabled Then
                preheat = mem.PreHeatCoil.Export(syst, True)
                preheat.SetPosition(130, 100)
                syst.AddDuct(j1, 1, preheat, 1)
                syst.AddDuct(preheat, 1, e1, 1)
            Else
                syst.AddDuct(j1, 1, e1, 1)
            End If
            'Ducts
            syst.AddDuct(e1, 1, f1, 1)
            syst.AddDuct(f1, 1, j3, 1)
            syst.AddDuct(j3, 1, h1, 1)
            ' The duct from the heating coil to the terminal fan is kept because ctrl2 senses it.
            Dim d As TPD.Duct = syst.AddDuct(h1, 1, f3, 1)
            syst.AddDuct(f3, 1, z, 1)
            Dim d2 As TPD.Duct = syst.AddDuct(z, 1, j4, 1)
            syst.AddDuct(j4, 1, j3, 1)
            syst.AddDuct(j4, 1, f2, 1)
            syst.AddDuct(f2, 1, e1, 2)
            syst.AddDuct(e1, 2, j2, 1)
            d2.AddNode(730, 100)
            d2.AddNode(730, 210)
            'Control arcs
            Dim ca1 As TPD.ControlArc = ctrl1.AddControlArc(h1)
            ' ctrl2 works the exchanger from conditions in the duct after the heating coil, while
            ' ctrl1 works the heating coil from the zone.
            Dim ca2 As TPD.ControlArc = ctrl2.AddControlArc(e1)
            Dim sa1 As TPD.SensorArc = ctrl1.AddSensorArcToComponent(z, 1)
            Dim sa2 As TPD.SensorArc = ctrl2.AddSensorArc(d)
            ca1.AddNode(490, 140)
            ca2.AddNode(180, 70)
            sa1.AddNode(645, 140)
            sa2.AddNode(510, 70)
            'Controller1
            ctrl1.Band = 1
            ctrl1.ControlType = 0
            ctrl1.Gradient = -1
            ctrl1.Max = 1
            ctrl1.Min = 0
            ctrl1.SensorArc1 = sa1
            ctrl1.SensorType = 8
            ctrl1.SensorPresetType = 1
            'Controller2
            ctrl2.ControlType = 2
            ctrl2.Setpoint = 0
            ctrl2.SensorArc1 = sa2
            'Add Calendar
            For dt = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
                Dim dayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(dt)
                ctrl1.AddDayType(dayType)
                ctrl2.AddDayType(dayType)
            Next
            ' The optional terminal fan controller senses the zone, and its output limits run from
            ' 0.6 to 1.
            If ECVAV = True Then
                Dim ctrl As TPD.Controller = syst.AddController
                ctrl.AddControlArc(f3)
                Dim s As TPD.SensorArc = ctrl.AddSensorArcToComponent(z, 1)
                ctrl.Band = 1
                ctrl.ControlType = 0
                ctrl.Gradient = -1
                ctrl.Max = 1
                ctrl.Min = 0.6
                ctrl.SensorArc1 = s
                ctrl.SensorType = 8
                ctrl.SensorPresetType = 3
                For dt = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
                    Dim dayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(dt)
                    ctrl.AddDayType(dayType)
                Next
                ctrl.SetPosition(620, 150)
            End If
            'Sizing
            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                If mem.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                    f3.DesignFlowType = TPD.tpdFlowRateType.flSizeTempDiff
                    z.FlowRate.SizeValue1 = mem.TerminalFan.SizingDeltaT
                    z.FlowRate.SizeValue2 = mem.TerminalFan.SizingDeltaT
                End If
                If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    f1.DesignFlowType = TPD.tpdFlowRateType.flSizeOAC
                    f2.DesignFlowType = TPD.tpdFlowRateType.flSizeOAC
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one TPD system for the whole system rather than one per member. The template uses
    ''' generic components, except for the exchanger and preheat coil, which are exported from the
    ''' first member. The template is bundled into a component group repeated once per member, and
    ''' each member's data is then written onto its own copy. Needs at least one member, since
    ''' Members(0) is read.
    ''' </summary>
    Sub ExportOther(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        Dim syst As TPD.System = plant.AddSystem()
        ' The GUID is stored on the system itself, not on members as in the other two layouts.
        GUID = syst.GUID
        syst.Name = TypeStr & " - " & Name
        Dim j1 As TPD.Junction = syst.AddJunction()
        Dim j2 As TPD.Junction = syst.AddJunction()
        Dim j3 As TPD.Junction = syst.AddJunction()
        Dim j4 As TPD.Junction = syst.AddJunction()
        ' Stays Nothing unless the preheat coil is enabled; only then is it added to the group.
        Dim preheat As TPD.HeatingCoil = Nothing
        Dim mem As sysFancoilHeatingOnlyMember = Members(0)
        Dim h2 As TPD.HeatingCoil = syst.AddHeatingCoil()
        Dim e1 As TPD.Exchanger = mem.Exchanger.Export(syst, True)
        Dim f1 As TPD.Fan = syst.AddFan()
        Dim f2 As TPD.Fan = syst.AddFan()
        Dim f3 As TPD.Fan = syst.AddFan()
        Dim z As TPD.SystemZone = syst.AddSystemZone()
        Dim ctrl1 As TPD.Controller = syst.AddController
        Dim ctrl2 As TPD.Controller = syst.AddController
        j1.SetPosition(100, 110)
        j2.SetPosition(100, 190)
        j3.SetPosition(360, 100)
        j4.SetPosition(360, 200)
        h2.SetPosition(480, 90)
        e1.SetPosition(160, 100)
        f1.SetPosition(240, 100)
        f2.SetPosition(240, 190)
        f3.SetPosition(520, 90)
        z.SetPosition(630, 70)
        ctrl1.SetPosition(590, 130)
        ctrl2.SetPosition(280, 60)
        f2.SetDirection(TPD.tpdDirection.dirDown)
        j2.SetDirection(TPD.tpdDirection.dirDown)
        j4.SetDirection(TPD.tpdDirection.dirDown)
        'Preheat Coil
        If mem.PreHeatCoil.Enabled Then
            preheat = mem.PreHeatCoil.Export(syst, True)
            preheat.SetPosition(130, 100)
            syst.AddDuct(j1, 1, preheat, 1)
            syst.AddDuct(preheat, 1, e1, 1)
        Else
            syst.AddDuct(j1, 1, e1, 1)
        End If
        'Ducts
        syst.AddDuct(e1, 1, f1, 1)
        syst.AddDuct(f1, 1, j3, 1)
        syst.AddDuct(j3, 1, h2, 1)
        ' Kept as the duct that ctrl2 senses, while d is the return duct given bend nodes.
        Dim d1 As TPD.Duct = syst.AddDuct(h2, 1, f3, 1)
        syst.AddDuct(f3, 1, z, 1)
        Dim d As TPD.Duct = syst.AddDuct(z, 1, j4, 1)
        syst.AddDuct(j4, 1, j3, 1)
        syst.AddDuct(j4, 1, f2, 1)
        syst.AddDuct(f2, 1, e1, 2)
        syst.AddDuct(e1, 2, j2, 1)
        d.AddNode(730, 100)
        d.AddNode(730, 210)
        'Control arcs and sensor arcs
        Dim ca1 As TPD.ControlArc = ctrl1.AddControlArc(h2)
        Dim ca2 As TPD.ControlArc = ctrl2.AddControlArc(e1)
        Dim sa1 As TPD.SensorArc = ctrl1.AddSensorArcToComponent(z, 1)
        Dim sa2 As TPD.SensorArc = ctrl2.AddSensorArc(d1)
        ca1.AddNode(490, 140)
        ca2.AddNode(180, 70)
        sa1.AddNode(645, 140)
        sa2.AddNode(510, 70)
        'Controller1
        ctrl1.Band = 1
        ctrl1.ControlType = 0
        ctrl1.Gradient = -1
        ctrl1.Max = 1
        ctrl1.Min = 0
        ctrl1.SensorArc1 = sa1
        ctrl1.SensorType = 8
        ctrl1.SensorPresetType = 1
        'Controller2
        ctrl2.ControlType = 2
        ctrl2.Setpoint = 0
        ctrl2.SensorArc1 = sa2
        'Add Calendar
        For dt = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
            Dim dayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(dt)
            ctrl1.AddDayType(dayType)
            ctrl2.AddDayType(dayType)
        Next
        'ECVAV
        Dim ctrl As TPD.Controller = Nothing
        If ECVAV = True Then
            ctrl = syst.AddController
            ctrl.AddControlArc(f3)
            Dim s As TPD.SensorArc = ctrl.AddSensorArcToComponent(z, 1)
            ctrl.Band = 1
            ctrl.ControlType = 0
            ctrl.Gradient = -1
            ctrl.Max = 1
            ctrl.Min = 0.6
            ctrl.SensorArc1 = s
            ctrl.SensorType = 8
            ctrl.SensorPresetType = 3
            For dt = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
                Dim dayType As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(dt)
                ctrl.AddDayType(dayType)
            Next
            ctrl.SetPosition(620, 150)
        End If

        '============================================================='
        'Create a ComponentGroup to handle the Multiple Configuration'
        '============================================================='
        Dim syscomps(9) As TPD.SystemComponent
        syscomps(0) = j1
        syscomps(1) = j2
        syscomps(2) = j3
        syscomps(3) = j4
        syscomps(4) = h2
        syscomps(5) = e1
        syscomps(6) = f1
        syscomps(7) = f2
        syscomps(8) = f3
        syscomps(9) = z

        ' i is the number of components in each group copy: 10, or 11 when the preheat coil is
        ' added as the last entry.
        Dim i As Short = 10
        If mem.PreHeatCoil.Enabled Then
            ReDim Preserve syscomps(10)
            syscomps(10) = preheat
            i = 11
        End If

        ' Controllers repeated with the group: the two fixed ones, plus the ECVAV controller when
        ' it exists.
        Dim ctrls(1) As TPD.Controller
        ctrls(0) = ctrl1
        ctrls(1) = ctrl2
        If ECVAV = True Then
            ReDim Preserve ctrls(2)
            ctrls(2) = ctrl
        End If

        Dim grp As TPD.ComponentGroup = syst.AddGroup(syscomps, ctrls)

        '==============================================================
        'Export each Mutliple Configuration into its individual system'
        '==============================================================


        grp.SetMultiplicity(Members.Count)

        ' Each member writes onto its own copy of the group, at its list position times i plus a
        ' fixed offset. With i of 10, the member at position 1 gets the heating coil at 15, fresh
        ' air fan at 17, extract fan at 18, terminal fan at 19 and zone at 20. These Export calls
        ' receive an existing group component instead of the system.
        For Each mem2 As sysFancoilHeatingOnlyMember In Members
            mem2.ExtractFan.FlowRate = mem2.FreshAirFan.FlowRate
            mem2.HeatingCoil.Export(grp.GetComponent(Members.IndexOf(mem2) * i + 5), False)
            Dim f4 As TPD.Fan = mem2.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(mem2) * i + 7), False)
            Dim f5 As TPD.Fan = mem2.ExtractFan.Export(grp.GetComponent(Members.IndexOf(mem2) * i + 8), False)
            Dim f6 As TPD.Fan = mem2.TerminalFan.Export(grp.GetComponent(Members.IndexOf(mem2) * i + 9), False)
            Dim z2 As TPD.SystemZone = mem2.Zone.Export(grp.GetComponent(Members.IndexOf(mem2) * i + 10), False)
            If mem2.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
                f6.DesignFlowType = TPD.tpdFlowRateType.flSizeTempDiff
                z2.FlowRate.SizeValue1 = mem2.TerminalFan.SizingDeltaT
                z2.FlowRate.SizeValue2 = mem2.TerminalFan.SizingDeltaT
            End If
            If mem2.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                f4.DesignFlowType = TPD.tpdFlowRateType.flSizeOAC
                f5.DesignFlowType = TPD.tpdFlowRateType.flSizeOAC
            End If
            ' Each pass overwrites the system multiplicity, so it ends with the last member's
            ' value.
            syst.Multiplicity = mem2.Multiplicity

        Next
    End Sub
    ''' <summary>
    ''' Zones are mapped by GUID through zoneMap, so each source zone needs an entry or the
    ''' dictionary lookup throws. Assigning c.Zones creates one member per zone through the setter.
    ''' Each member is then filled from the source member found with the same zone GUID, cloning
    ''' components with the new system as parent and with the design condition and group maps.
    ''' </summary>
    Public Overrides Function Clone(zoneMap As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim c As New sysFancoilHeatingOnly
        c.Description = Description
        c.Multiplicity = Multiplicity
        c.Name = Name
        c.GUID = GUID
        c.ExcludeFromExport = ExcludeFromExport

        c.ECVAV = ECVAV

        Dim nz As New ObjectModel.Collection(Of Zone)
        For Each z As Zone In Zones
            nz.Add(zoneMap(z.GUID))
        Next
        c.Zones = nz

        For Each mem1 As sysFancoilHeatingOnlyMember In c.Members
            Dim mem2 As sysFancoilHeatingOnlyMember = FindMemberByGUID(mem1.Zone.GUID)
            mem1.Description = mem2.Description
            mem1.ExtractFan = mem2.ExtractFan.Clone(c, Nothing, dcs, grps)
            mem1.FreshAirFan = mem2.FreshAirFan.Clone(c, Nothing, dcs, grps)
            mem1.TerminalFan = mem2.TerminalFan.Clone(c, Nothing, dcs, grps)
            mem1.HeatingCoil = mem2.HeatingCoil.Clone(c, Nothing, dcs, grps)
            mem1.Exchanger = mem2.Exchanger.Clone(c, Nothing, dcs, grps)
            mem1.PreHeatCoil = mem2.PreHeatCoil.Clone(c, Nothing, dcs, grps)
            ' Re-initialised once its components are replaced, as in AddZone, before the coil and
            ' zone are pointed at the copy.
            mem1.InitComponents()
            mem1.HeatingCoil.ParentObject = c
            mem1.Zone.System = c
        Next
        ' Regulations data is copied only when present; otherwise the copy keeps its default.
        If RegsObject IsNot Nothing Then
            c.RegsObject = RegsObject.Clone
        End If
        Return c
    End Function

    ''' <summary>
    ''' Fills the transfer store from the first member only. Any exception, including the one raised
    ''' when there are no members, falls back to the base update.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            'Use the first member to transfer values from
            Dim mem As sysFancoilHeatingOnlyMember = Members(0)
            With PropertyTransferStore
                .SupplyFanSet = True
                .SupplyFanSFP = mem.FreshAirFan.SFP
                .SupplyFanHeatGain = mem.FreshAirFan.HeatGainFactor
                .ExtractFanSet = True
                .ExtractFanSFP = mem.ExtractFan.SFP
                .ExtractFanHeatGain = mem.ExtractFan.HeatGainFactor
                .ExchangerSet = True
                .ExchangerSensEff = mem.Exchanger.SensibleEfficiency
                .ExchangerLateEff = mem.Exchanger.LatentEfficiency
                .TerminalFanSet = True
                ' Only the flow field that matches the terminal fan's type is written, and a sized
                ' fan writes none. The fan type itself is always recorded.
                If mem.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                    .TerminalFanFlowRateACH = mem.TerminalFan.FlowRateACH
                ElseIf mem.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                    .TerminalFanFlowPerArea = mem.TerminalFan.FlowRatePerMetreSq
                ElseIf mem.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                    .TerminalFanFlowRate = mem.TerminalFan.FlowRate
                End If
                .TerminalFanSFP = mem.TerminalFan.SFP
                .TerminalFanHeatGain = mem.TerminalFan.HeatGainFactor
                .TerminalFanFlowSizeType = mem.TerminalFan.FanType
                If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    .AmendForUKBR()
                End If
            End With
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Applies each flagged group of values to every member. A terminal flow value of zero counts
    ''' as unset and leaves the member's value alone, while the fan type is always copied. If an
    ''' exception is raised partway, members already changed keep their new values and the base
    ''' method then runs.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With PropertyTransferStore
                If .SupplyFanSet Then
                    For Each mem As sysFancoilHeatingOnlyMember In Members
                        mem.FreshAirFan.SFP = .SupplyFanSFP
                        mem.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each mem As sysFancoilHeatingOnlyMember In Members
                        mem.ExtractFan.SFP = .ExtractFanSFP
                        mem.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each mem As sysFancoilHeatingOnlyMember In Members
                        mem.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        mem.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
                If .TerminalFanSet Then
                    For Each mem As sysFancoilHeatingOnlyMember In Members
                        mem.TerminalFan.SFP = .TerminalFanSFP
                        If .TerminalFanFlowRateACH <> 0 Then
                            mem.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        End If
                        If .TerminalFanFlowRate <> 0 Then
                            mem.TerminalFan.FlowRate = .TerminalFanFlowRate
                        End If
                        If .TerminalFanFlowPerArea <> 0 Then
                            mem.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        End If
                        mem.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        mem.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' ECVAV is written or read after the base data. On read, components are re-initialised once
    ''' all data has loaded.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("ECVAV", ECVAVField)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
