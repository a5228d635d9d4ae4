''' <summary>
''' Constant-air-volume rooftop system. It keeps one sysCAVRooftopMember per zone, holding that
''' zone's fans, coils, exchanger, optimiser and preheat coil.
''' </summary>
Public Class sysCAVRooftop
    Inherits HVACSystem

    ''' <summary>
    ''' Localised labels, such as the one returned by TypeStr, come from this resource manager.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager


    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysCAVRooftop
        End Get
    End Property
    'Get the system type string
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_CAV")
        End Get
    End Property
    'We need to synchronise CAV member objects with Zone objects
    'Whenever the Zones collection is set, we get/create CAV members to match
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of TPDx.Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As System.Collections.ObjectModel.Collection(Of TPDx.Zone))
            MyBase.Zones = Value
            'See if we have any members that are not in the Zones collection and remove them
            Dim i As Integer
            Dim z As Zone
            Dim mem As sysCAVRooftopMember
            ' Runs backwards so that removing a member does not shift the indices still to be
            ' visited.
            For i = Members.Count - 1 To 0 Step -1
                mem = CType(Members.Item(i), sysCAVRooftopMember)
                ' Members whose zone is no longer in the collection are dropped.
                If Zones.Contains(mem.Zone) = False Then
                    Members.Remove(mem)
                End If
            Next

            'Now loop the zones and add members if not already present
            For i = Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                ' Every zone in the collection points back to this system.
                z.System = Me

                Dim b As Boolean
                b = False
                For j As Integer = 0 To Members.Count - 1
                    ' Matching is by reference, not by name or GUID.
                    If Members.Item(j).Zone Is z Then
                        b = True
                        Exit For
                    End If
                Next
                If b = False Then
                    ' Members created here get constructor defaults. Unlike AddZone, nothing is
                    ' copied from the first member.
                    Dim m As New sysCAVRooftopMember(Me)
                    m.Zone = z
                    Members.Add(m)
                End If
            Next
        End Set
    End Property
    'This method is called from the zone property dialog when a zone is added to a zone group
    'linked to this system.
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' Adding a zone that is already present does nothing.
        If Zones.Contains(_zone) = True Then Return

        Zones.Add(_zone)
        'Set the zone's system property
        _zone.System = Me
        'Get/create a member property set for our new zone
        Dim b As Boolean
        b = False
        For j As Integer = 0 To Members.Count - 1
            If Members.Item(j).Zone Is _zone Then
                b = True
                Exit For
            End If
        Next
        If b = False Then
            Dim m As New sysCAVRooftopMember(Me)
            m.Zone = _zone
            If Members.Count > 0 Then
                ' The first member acts as the template. When there are no members yet, the new
                ' member keeps its constructor defaults.
                Dim ms As sysCAVRooftopMember = CType(Members.First, sysCAVRooftopMember)

                'Set defaults from template (first) member
                m.Description = ms.Description
                ' The clones are owned by this system. The electrical, heating and cooling groups
                ' are then set from the template below, so that the new member refers to the same
                ' group objects as the first one.
                m.ExtractFan = CType(ms.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                m.FreshAirFan = CType(ms.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                m.HeatingCoil = CType(ms.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                m.CoolingCoil = CType(ms.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing), compCoolCoil)
                m.Exchanger = CType(ms.Exchanger.Clone(Me, Nothing, Nothing, Nothing), compExchanger)
                m.Optimiser = CType(ms.Optimiser.Clone(Me, Nothing, Nothing, Nothing), compOptimiser)
                m.PreHeatCoil = CType(ms.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing), compPreHeat)

                ' Each group is copied only when the template has one. Otherwise the clone's value
                ' is left as it is.
                If Not ms.ExtractFan.ElecGroup Is Nothing Then
                    m.ExtractFan.ElecGroup = ms.ExtractFan.ElecGroup
                End If

                If Not ms.FreshAirFan.ElecGroup Is Nothing Then
                    m.FreshAirFan.ElecGroup = ms.FreshAirFan.ElecGroup
                End If

                If Not ms.HeatingCoil.HeatingGroup Is Nothing Then
                    m.HeatingCoil.HeatingGroup = ms.HeatingCoil.HeatingGroup
                End If
                If Not ms.CoolingCoil.CoolGroup Is Nothing Then
                    m.CoolingCoil.CoolGroup = ms.CoolingCoil.CoolGroup
                End If

                If Not ms.PreHeatCoil.HeatingGroup Is Nothing Then
                    m.PreHeatCoil.HeatingGroup = ms.PreHeatCoil.HeatingGroup
                End If

                'Need to initialise internal and external references
                m.InitComponents()

                ' The parent links are set after InitComponents.
                m.HeatingCoil.ParentObject = Me
                m.CoolingCoil.ParentObject = Me
                m.Zone.System = Me

            End If
            ' The member is added whether or not a template existed.
            Members.Add(m)

        End If
    End Sub
    'Call UK or Other version depending on schematic type
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        ' UKBR exports one plant system per member. Other clients export one system holding a
        ' component group with one copy per member.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If
    End Sub
    'Export the System to a TPD file - UKBR version
    Public Sub ExportUKBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        'First add the system to the plant

        Dim sys As TPD.System
        Dim jn As TPD.Junction
        Dim jn2 As TPD.Junction
        Dim jn3 As TPD.Junction
        Dim o As TPD.Optimiser
        Dim hc As TPD.HeatingCoil
        Dim cc As TPD.CoolingCoil
        Dim ex As TPD.Exchanger
        Dim f As TPD.Fan
        Dim f2 As TPD.Fan
        Dim z As TPD.SystemZone
        Dim hcp As TPD.HeatingCoil
        Dim cntr As TPD.Controller
        Dim cntr1 As TPD.Controller
        Dim lc As Object = Nothing
        Dim lsc1 As TPD.ControlArc
        Dim lssa As TPD.SensorArc
        Dim lssb As TPD.SensorArc
        Dim lssc As TPD.SensorArc
        Dim lssd As TPD.SensorArc
        Dim lsse As TPD.SensorArc
        Dim lssf As TPD.SensorArc
        Dim ltdx As TPD.Duct

        ' Each member becomes its own plant system. Before export, the extract fan flow and the
        ' optimiser's maximum fresh air are forced to the supply fan flow, so that extract and
        ' supply stay balanced. The member GUID is then overwritten with the new plant system's
        ' GUID.
        For Each mem As sysCAVRooftopMember In Members
            'We must adjust the flow rate for the extract fan so it is the same as the supply fan before we export
            mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate

            'Ensure optimiser max fresh air is the same as the fan !
            mem.Optimiser.MaxFreshAir = mem.FreshAirFan.FlowRate
            'Create a new paste group in the plant
            sys = plant.AddSystem()
            'Must set the system GUID so it matches the member GUID (not automatic - it is set initially from the template group)
            mem.GUID = sys.GUID


            'Now add the members
            'Set the multiplicity
            sys.Multiplicity = mem.Multiplicity
            '***Note we don't set any group level properties!
            'Give the paste system a sensible name
            sys.Name = TypeStr & " - " & mem.Zone.Name

            'Now we generate instances of each component in the group
            'We keep a record of paste instance GUIDs to allow us to relate these to the group templates
            'This allows us to transfer any default data

            'We add components in the same way as the original system schematic

            jn = sys.AddJunction()
            jn2 = sys.AddJunction()
            o = mem.Optimiser.Export(sys, True)
            jn3 = sys.AddJunction()
            hc = mem.HeatingCoil.Export(sys, True)
            cc = mem.CoolingCoil.Export(sys, True)
            ex = mem.Exchanger.Export(sys, True)
            f = mem.FreshAirFan.Export(sys, True)
            f2 = mem.ExtractFan.Export(sys, True)
            z = mem.Zone.Export(sys, True)

            cntr = sys.AddController()
            cntr1 = sys.AddController()
            Dim cntr3 As TPD.Controller = sys.AddController
            Dim cntr4 As TPD.Controller = sys.AddController
            Dim cntr5 As TPD.Controller = sys.AddController
            Dim cntr6 As TPD.Controller = sys.AddController
            Dim cntr7 As TPD.Controller = sys.AddController
            'Now position components and controllersGroup
            jn.SetPosition(100, 110)
            jn2.SetPosition(100, 190)
            o.SetPosition(260, 100)
            jn3.SetPosition(260, 200)
            hc.SetPosition(380, 100)
            cc.SetPosition(330, 100)
            ex.SetPosition(160, 100)
            f.SetPosition(450, 100)
            f2.SetPosition(400, 240)
            z.SetPosition(630, 80)
            cntr.SetPosition(590, 170)
            cntr1.SetPosition(590, 210)
            cntr3.SetPosition(350, 40)
            cntr4.SetPosition(430, 150)
            cntr5.SetPosition(430, 190)
            cntr6.SetPosition(380, 150)
            cntr7.SetPosition(330, 190)

            'Set directions of fan, junctions and hs/hr where needed
            f2.SetDirection(TPD.tpdDirection.tpdDown)
            jn2.SetDirection(TPD.tpdDirection.tpdDown)
            jn3.SetDirection(TPD.tpdDirection.tpdLeft)

            ' The preheat coil sits between the intake junction and the exchanger only when
            ' enabled. Otherwise the junction connects straight to the exchanger.
            If mem.PreHeatCoil.Enabled = True Then
                hcp = mem.PreHeatCoil.Export(sys, True)
                hcp.SetPosition(130, 100)
                'Connect preheat coil to exchanger and junction
                sys.AddDuct(jn, 1, hcp, 1)
                sys.AddDuct(hcp, 1, ex, 1)
            Else
                sys.AddDuct(jn, 1, ex, 1)
            End If

            'Connect components
            sys.AddDuct(ex, 1, o, 1)
            ' Supply runs from the exchanger's port 1 through the optimiser, cooling coil, heating
            ' coil and supply fan to the zone. Return air from the extract fan splits at jn3 to
            ' the exchanger's port 2 (exhaust, on to jn2) and to the optimiser's port 2.
            sys.AddDuct(o, 1, cc, 1)
            sys.AddDuct(cc, 1, hc, 1)
            Dim ltdh As TPD.Duct = sys.AddDuct(hc, 1, f, 1)
            ltdx = sys.AddDuct(f, 1, z, 1)
            Dim ltdz As TPD.Duct = sys.AddDuct(z, 1, f2, 1)
            sys.AddDuct(f2, 1, jn3, 1).AddNode(270, 250)
            sys.AddDuct(jn3, 1, ex, 2)
            sys.AddDuct(jn3, 1, o, 2)
            sys.AddDuct(ex, 2, jn2, 1)
            ltdz.AddNode(730, 110)
            ltdz.AddNode(730, 260)


            'Connect and position controller arcs
            lsc1 = cntr3.AddControlArc(ex)
            ' The cooling coil is driven by the Min selector cntr7. Its output is the lower of the
            ' off-coil signal (cntr5) and the zone signal (cntr1).
            Dim lsc2 As TPD.ControlArc = cntr7.AddControlArc(cc)
            Dim lsc4 As TPD.ControlArc = cntr7.AddChainArc(cntr5)
            Dim lsc6 As TPD.ControlArc = cntr7.AddChainArc(cntr1)
            ' The heating coil is driven by the Min selector cntr6. Its output is the lower of the
            ' off-coil signal (cntr4) and the zone lower-reference signal (cntr).
            Dim lsc3 As TPD.ControlArc = cntr6.AddControlArc(hc)
            Dim lsc5 As TPD.ControlArc = cntr6.AddChainArc(cntr4)
            Dim lsc7 As TPD.ControlArc = cntr6.AddChainArc(cntr)

            ' In this export, ltdx is the duct from the supply fan to the zone and ltdh is the
            ' duct after the heating coil. In ExportOther, ltdx is the duct after the heating
            ' coil.
            lssc = cntr4.AddSensorArc(ltdx)
            lssd = cntr5.AddSensorArc(ltdx)
            lssa = cntr3.AddSensorArc(ltdh)
            lsse = cntr.AddSensorArcToComponent(z, 1)
            lssf = cntr1.AddSensorArcToComponent(z, 1)
            'Apply nodes to control arcs 
            lsc1.AddNode(180, 50)
            lssa.AddNode(425, 50)
            lsc3.AddNode(390, 160)
            lsc5.AddNode(390, 160)
            lsc7.AddNode(390, 180)
            lssc.AddNode(570, 160)
            lsse.AddNode(645, 180)
            lsc2.AddNode(340, 200)
            lsc4.AddNode(340, 200)
            lsc6.AddNode(340, 220)
            lssd.AddNode(570, 200)
            lssf.AddNode(645, 220)

            'Define controllers
            cntr6.ControlType = TPD.tpdControlType.tpdMin
            cntr7.ControlType = TPD.tpdControlType.tpdMin


            cntr5.Band = 1
            cntr5.ControlType = TPD.tpdControlType.tpdProportional
            cntr5.Gradient = 1
            cntr5.Max = 1
            cntr5.Min = 0
            cntr5.SensorArc1 = lssd
            cntr5.SensorType = TPD.tpdSensorType.tpdOffcoilTemp
            ' For example, an upper limit of 25 with a cooling DeltaT of 8 gives an off-coil
            ' setpoint of 17.
            cntr5.Setpoint = mem.Zone.UpperLimit - mem.CoolingCoil.DeltaT

            cntr1.Band = 1
            cntr1.ControlType = TPD.tpdControlType.tpdProportional
            cntr1.Gradient = 1
            cntr1.Max = 1
            cntr1.Min = 0
            cntr1.SensorArc1 = lssf
            cntr1.SensorType = TPD.tpdSensorType.tpdZoneTemp
            cntr1.SensorPresetType = TPD.tpdSensorPresetType.tpdOffcoil


            ' Gradient -1 makes the heating signal rise as the temperature falls. The cooling
            ' controllers use +1.
            cntr4.Band = 1
            cntr4.ControlType = TPD.tpdControlType.tpdProportional
            cntr4.Gradient = -1
            cntr4.Max = 1
            cntr4.Min = 0
            cntr4.SensorArc1 = lssc
            cntr4.SensorType = TPD.tpdSensorType.tpdOffcoilTemp
            ' For example, a lower limit of 21 with a heating DeltaT of 10 gives an off-coil
            ' setpoint of 31.
            cntr4.Setpoint = mem.Zone.LowerLimit + mem.HeatingCoil.DeltaT

            cntr.Band = 1
            cntr.ControlType = TPD.tpdControlType.tpdProportional
            cntr.Gradient = -1
            cntr.Max = 1
            cntr.Min = 0
            cntr.SensorArc1 = lsse
            cntr.SensorType = TPD.tpdSensorType.tpdZoneTemp
            cntr.SensorPresetType = TPD.tpdSensorPresetType.tpdLowerRef

            cntr3.ControlType = TPD.tpdControlType.tpdNot
            cntr3.Setpoint = 0
            cntr3.SensorArc1 = lssa

            'Add the optimiser controller unless this is a plain mixing box in UKBR
            If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                ' lc is declared as Object, so the calls on it below are late bound and are not
                ' type checked at compile time.
                lc = sys.AddController()
                lc.SetPosition(350, 70)
                CType(lc.AddControlArc(o), TPD.ControlArc).AddNode(290, 80)
                lssb = lc.AddSensorArc(ltdh)
                lssb.AddNode(425, 80)
                ' A proportional controller with Min and Max both 1 always outputs 1, whatever the
                ' sensor reads.
                If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                    lc.ControlType = TPD.tpdControlType.tpdNot
                Else
                    lc.ControlType = TPD.tpdControlType.tpdProportional
                    lc.Min = 1
                    lc.Max = 1
                End If
                lc.Setpoint = 0
                lc.SensorArc1 = lssb
            End If

            'Set the day types - do it here as possibly conditional so it makes more sense together
            Dim dt As TPD.PlantDayType
            ' Calendar day types are numbered from 1. Every controller gets every day type.
            Dim c As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
            For j As Integer = 1 To c
                dt = doc.EnergyCentre.GetCalendar.GetDayType(j)

                'Set day types for all the controllers
                cntr.AddDayType(dt)
                cntr1.AddDayType(dt)
                cntr3.AddDayType(dt)
                cntr4.AddDayType(dt)
                cntr5.AddDayType(dt)
                cntr6.AddDayType(dt)
                cntr7.AddDayType(dt)
                If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                    lc.AddDayType(dt)
                End If
            Next

            'See if we have a region with no heat recovery - if so switch it off
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = tpdxEnums.RegsType.NI Then
                ' OR-ing in 1 sets bit 1 of the exchanger flags and keeps the other bits. Per the
                ' comment above, this switches heat recovery off for NI regulations.
                ex.Flags = ex.Flags Or 1
            End If


            'Now apply defaults (not needed for non-sized types in UKBR) 

            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                'OK now fill in defaults from template component in group
                If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then o.MinFreshAirType = TPD.tpdFlowRateType.tpdUnsdDEF

                'Fill in pre flowed values
                If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    ' The sized zone flow takes the heating and cooling DeltaT as its two size
                    ' values.
                    z.FlowRate.SizeValue1 = mem.HeatingCoil.DeltaT
                    z.FlowRate.SizeValue2 = mem.CoolingCoil.DeltaT
                    'Set design flow flags for fans and optimiser
                    f.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
                    f2.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
                    o.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
                End If
            End If
        Next
    End Sub
    'Export the System to a TPD file - Other version
    Public Sub ExportOther(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        'First add the system to the plant
        Dim sys As TPD.System = plant.AddSystem()
        'Must set the system GUID so it matches the plant system
        GUID = sys.GUID

        Dim jn As TPD.Junction
        Dim jn2 As TPD.Junction
        Dim jn3 As TPD.Junction
        Dim o As TPD.Optimiser
        Dim hc As TPD.HeatingCoil
        Dim cc As TPD.CoolingCoil
        Dim ex As TPD.Exchanger
        Dim f As TPD.Fan
        Dim f2 As TPD.Fan
        Dim z As TPD.SystemZone
        Dim hcp As TPD.HeatingCoil = Nothing
        Dim cntr As TPD.Controller
        Dim cntr1 As TPD.Controller
        Dim lc As Object = Nothing
        'Give the system a sensible name
        sys.Name = TypeStr & " - " & Name
        Dim cntr2 As TPD.Controller
        Dim lsc1 As TPD.ControlArc
        Dim lssa As TPD.SensorArc
        Dim lssb As TPD.SensorArc
        Dim lssc As TPD.SensorArc
        Dim lssd As TPD.SensorArc
        Dim ltdx As TPD.Duct

        'Get the member for the first zone
        Dim mem As sysCAVRooftopMember = CType(Members(0), sysCAVRooftopMember)

        ' The heating coil, cooling coil, fans and zone are added empty here. Their data is
        ' written later, per member, through the group copies. The optimiser and exchanger are
        ' exported from the first member as the template.
        jn = sys.AddJunction()
        jn2 = sys.AddJunction()
        o = mem.Optimiser.Export(sys, True)
        jn3 = sys.AddJunction()
        hc = sys.AddHeatingCoil
        cc = sys.AddCoolingCoil
        ex = mem.Exchanger.Export(sys, True)
        f = sys.AddFan()
        f2 = sys.AddFan()
        z = sys.AddSystemZone()

        cntr = sys.AddController()
        cntr1 = sys.AddController()
        cntr2 = sys.AddController()
        'Now position components and controllers Group
        jn.SetPosition(100, 110)
        jn2.SetPosition(100, 190)
        o.SetPosition(260, 100)
        jn3.SetPosition(260, 200)
        hc.SetPosition(380, 100)
        cc.SetPosition(330, 100)
        ex.SetPosition(160, 100)
        f.SetPosition(450, 100)
        f2.SetPosition(400, 240)
        z.SetPosition(630, 80)
        cntr.SetPosition(590, 170)
        cntr1.SetPosition(590, 210)
        cntr2.SetPosition(350, 40)

        'Set directions of fan, junctions and hs/hr where needed
        f2.SetDirection(TPD.tpdDirection.tpdDown)
        jn2.SetDirection(TPD.tpdDirection.tpdDown)
        jn3.SetDirection(TPD.tpdDirection.tpdLeft)

        If mem.PreHeatCoil.Enabled = True Then
            hcp = mem.PreHeatCoil.Export(sys, True)
            hcp.SetPosition(130, 100)
            'Connect preheat coil to exchanger and junction
            sys.AddDuct(jn, 1, hcp, 1)
            sys.AddDuct(hcp, 1, ex, 1)
        Else
            sys.AddDuct(jn, 1, ex, 1)
        End If

        'Connect components
        sys.AddDuct(ex, 1, o, 1)
        sys.AddDuct(o, 1, cc, 1)
        sys.AddDuct(cc, 1, hc, 1)
        ltdx = sys.AddDuct(hc, 1, f, 1)
        sys.AddDuct(f, 1, z, 1)
        Dim ltdz As TPD.Duct = sys.AddDuct(z, 1, f2, 1)
        sys.AddDuct(f2, 1, jn3, 1).AddNode(270, 250)
        sys.AddDuct(jn3, 1, ex, 2)
        sys.AddDuct(jn3, 1, o, 2)
        sys.AddDuct(ex, 2, jn2, 1)
        ltdz.AddNode(730, 110)
        ltdz.AddNode(730, 260)


        'Connect and position controller arcs
        lsc1 = cntr2.AddControlArc(ex)
        Dim lsc2 As TPD.ControlArc = cntr1.AddControlArc(cc)
        Dim lsc3 As TPD.ControlArc = cntr.AddControlArc(hc)

        lssa = cntr2.AddSensorArc(ltdx)
        lssc = cntr.AddSensorArcToComponent(z, 1)
        lssd = cntr1.AddSensorArcToComponent(z, 1)

        'Apply nodes to control arcs
        lsc1.AddNode(180, 50)  'cntr2 -> ex
        lssa.AddNode(425, 50)  'ltdx -> cntr2
        lsc3.AddNode(390, 180)  'hc -> cntr
        lssc.AddNode(645, 180)  'zone z -> cntr
        lsc2.AddNode(340, 220)  'cc -> cntr1
        lssd.AddNode(645, 220)  'zone z-> cntr1

        'Define controllers
        cntr1.Band = 0.5
        cntr1.ControlType = TPD.tpdControlType.tpdProportional
        cntr1.Gradient = 1
        cntr1.Max = 1
        cntr1.Min = 0
        cntr1.SensorArc1 = lssd
        cntr1.SensorType = TPD.tpdSensorType.tpdZoneTemp
        'Allow for UK fan rise
        cntr1.SensorPresetType = TPD.tpdSensorPresetType.tpdOffcoil

        cntr.Band = 0.5
        cntr.ControlType = TPD.tpdControlType.tpdProportional
        cntr.Gradient = -1
        cntr.Max = 1
        cntr.Min = 0
        cntr.SensorArc1 = lssc
        cntr.SensorType = TPD.tpdSensorType.tpdZoneTemp
        cntr.SensorPresetType = TPD.tpdSensorPresetType.tpdLowerRef

        cntr2.ControlType = TPD.tpdControlType.tpdNot
        cntr2.Setpoint = 0
        cntr2.SensorArc1 = lssa

        'Add the optimiser controller unless this is a plain mixing box in UKBR
        If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            lc = sys.AddController()
            lc.SetPosition(350, 70)
            CType(lc.AddControlArc(o), TPD.ControlArc).AddNode(290, 80)
            lssb = lc.AddSensorArc(ltdx)
            lssb.AddNode(425, 80)
            If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                lc.ControlType = TPD.tpdControlType.tpdNot
            Else
                lc.ControlType = TPD.tpdControlType.tpdProportional
                lc.Min = 1
                lc.Max = 1
            End If
            lc.Setpoint = 0
            lc.SensorArc1 = lssb
        End If

        'Set the day types - do it here as possibly conditional so it makes more sense together
        Dim dt As TPD.PlantDayType
        Dim cx As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
        For j As Integer = 1 To cx
            dt = doc.EnergyCentre.GetCalendar.GetDayType(j)

            'Set day types for all the controllers
            cntr.AddDayType(dt)
            cntr1.AddDayType(dt)
            cntr2.AddDayType(dt)
            If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
                lc.AddDayType(dt)
            End If
        Next

        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            'OK now fill in defaults from template component in group
            If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then o.MinFreshAirType = TPD.tpdFlowRateType.tpdUnsdDEF

            'Fill in pre flowed values
            If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                z.FlowRate.SizeValue1 = mem.HeatingCoil.DeltaT
                z.FlowRate.SizeValue2 = mem.CoolingCoil.DeltaT
                'Set design flow flags for fans and optimiser
                f.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
                f2.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
                o.DesignFlowType = TPD.tpdFlowRateType.tpdSPFDEF
            End If
        End If

        'Can't define groups in the code above because the member c.functions 
        'have diffrent setups for different license types

        'Create empty arrays to define Group
        Dim na(9) As TPD.SystemComponent
        'Set the first ten items
        na(0) = jn
        na(1) = jn2
        na(2) = jn3
        na(3) = o
        na(4) = hc
        na(5) = cc
        na(6) = ex
        na(7) = f
        na(8) = f2
        na(9) = z
        ' cnx is the number of components in each group copy. GetComponent counts 1-based across
        ' all copies, so na(k) of the member at index i is found at i * cnx + k + 1. For example,
        ' with cnx 10 the member at index 2 has its optimiser (na(3)) at 24 and its zone (na(9))
        ' at 30. With a preheat coil cnx is 11, and the same zone is at 32. Reordering na breaks
        ' every offset below.
        Dim cnx As Integer = 10
        If mem.PreHeatCoil.Enabled = True Then
            ' ReDim Preserve keeps the ten entries already set and adds a slot for the preheat
            ' coil.
            ReDim Preserve na(10)
            na(10) = hcp
            cnx = 11
        End If

        'Create empty arrays to define controller Group
        Dim nc(2) As TPD.Controller
        'Set the controller items
        nc(0) = cntr
        nc(1) = cntr1
        nc(2) = cntr2
        ' The optimiser controller joins the controller group only when it was created above.
        If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            ReDim Preserve nc(3)
            nc(3) = CType(lc, TPD.Controller)
        End If

        'Add the group
        Dim pg As TPD.ComponentGroup = sys.AddGroup(na, nc)

        'OK set the multiplicities for the group
        pg.SetMultiplicity(Members.Count)

        'Now loop the members and set the instance properties to match those in the member
        For Each pmem As sysCAVRooftopMember In Members

            'We must adjust the flow rate for the extract fan so it is the same as the supply fan before we export
            pmem.ExtractFan.FlowRate = pmem.FreshAirFan.FlowRate

            'Ensure optimiser max fresh air is the same as the fan !
            pmem.Optimiser.MaxFreshAir = pmem.FreshAirFan.FlowRate

            'Export component instances from the template Group
            'Note the code generated for this looks strange but is exactly the same as above - 
            'we can't put these methods in a function as the component types vary with the license type
            'but this approach does no harm as the IDE checks types within the function call
            'eg the previous Export method calls used 'sys' not 'pg'

            pmem.Optimiser.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 4), False)
            ' The group multiplicity was set to Members.Count, so each member has exactly one
            ' copy, located by its position in Members. Exchanger and preheat data reach the
            ' copies only through the template export from the first member.
            Dim pghc As TPD.HeatingCoil = pmem.HeatingCoil.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 5), False)
            Dim pgcc As TPD.CoolingCoil = pmem.CoolingCoil.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 6), False)
            pmem.FreshAirFan.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 8), False)
            pmem.ExtractFan.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 9), False)

            'Set heating and cooling capacitys from zone limits
            pghc.MaximumOffcoil.Value = pmem.Zone.LowerLimit + pmem.HeatingCoil.DeltaT
            ' For example, a lower limit of 21 with a heating DeltaT of 10 gives a maximum
            ' off-coil of 31. An upper limit of 25 with a cooling DeltaT of 8 gives a minimum
            ' off-coil of 17.
            pgcc.MinimumOffcoil.Value = pmem.Zone.UpperLimit - pmem.CoolingCoil.DeltaT

            pmem.Zone.Export(pg.GetComponent(Members.IndexOf(pmem) * cnx + 10), False)

            '****Multiplicity could be variable in the future
            sys.Multiplicity = pmem.Multiplicity
        Next

    End Sub
    Public Overrides Function Clone(ByVal clonedZones As System.Collections.Generic.Dictionary(Of String, TPDx.Zone), ByVal grps As System.Collections.Generic.Dictionary(Of TPDx.BaseGroup, TPDx.BaseGroup), ByVal dcs As System.Collections.Generic.Dictionary(Of TPDx.DesignCondition, TPDx.DesignCondition)) As TPDx.HVACSystem
        Dim s As New sysCAVRooftop
        'Copy the name description and group flag (not Group!)
        s.Description = Description
        s.Multiplicity = Multiplicity
        s.Name = Name

        'Copy GUID so IDs are maintained
        s.GUID = GUID

        s.ExcludeFromExport = ExcludeFromExport

        'Copy zones (should already be cloned from parent)
        Dim nz As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Zones
            ' Dictionary.Item throws KeyNotFoundException when a zone GUID is missing, so every
            ' zone must already be in clonedZones.
            nz.Add(clonedZones.Item(z.GUID))
        Next
        ' Going through the Zones setter creates one fresh member per cloned zone. Those members
        ' are filled from the originals below.
        s.Zones = nz

        'Copy members
        Dim m As sysCAVRooftopMember
        For Each sm As sysCAVRooftopMember In s.Members
            ' The original member is looked up by the zone's GUID. If no match is found, m is
            ' Nothing and the next line throws.
            m = CType(FindMemberByGUID(sm.Zone.GUID), sysCAVRooftopMember)
            'Copy members data
            sm.Description = m.Description
            ' The design-condition and group maps are passed along, so the clones can be remapped
            ' to the cloned objects.
            sm.ExtractFan = CType(m.ExtractFan.Clone(s, Nothing, dcs, grps), compFan)
            sm.FreshAirFan = CType(m.FreshAirFan.Clone(s, Nothing, dcs, grps), compFan)
            sm.HeatingCoil = CType(m.HeatingCoil.Clone(s, Nothing, dcs, grps), compHeatCoil)
            sm.CoolingCoil = CType(m.CoolingCoil.Clone(s, Nothing, dcs, grps), compCoolCoil)
            sm.Exchanger = CType(m.Exchanger.Clone(s, Nothing, dcs, grps), compExchanger)
            sm.Optimiser = CType(m.Optimiser.Clone(s, Nothing, dcs, grps), compOptimiser)
            sm.PreHeatCoil = CType(m.PreHeatCoil.Clone(s, Nothing, dcs, grps), compPreHeat)

            'Need to initialise internal and external references
            sm.InitComponents()

            sm.HeatingCoil.ParentObject = s
            sm.CoolingCoil.ParentObject = s
            sm.Zone.System = s

        Next

        'Copy regs settings - a structure to structure copy
        If Not RegsObject Is Nothing Then s.RegsObject = RegsObject.Clone

        'Return the result
        Return s
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        'This override is to allow different behaviour when transferring to/from componentGroup types
        Try
            'Update property store
            Dim m As sysCAVRooftopMember = CType(Members.Item(0), sysCAVRooftopMember)

            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = m.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = m.FreshAirFan.HeatGainFactor

            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor

            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = m.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = m.Exchanger.LatentEfficiency

            ' For UKBR, the store is adjusted after being filled from the first member.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                PropertyTransferStore.AmendForUKBR()
            End If

        Catch

            ' Any exception, including one partway through the assignments, falls back to the
            ' base-class update.
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub
    Public Overrides Sub ApplyPropertyTransferStore()
        'This override is to allow different behaviour when transferring to/from componentGroup types
        Try
            'Need to get settings from the main member object to update the property store
            With PropertyTransferStore
                'Apply the supply fan data
                If .SupplyFanSet = True Then
                    ' Transferred settings are applied to every member, not just the first.
                    For Each m As sysCAVRooftopMember In Members
                        m.FreshAirFan.SFP = .SupplyFanSFP
                        m.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If

                If .ExtractFanSet = True Then
                    For Each m As sysCAVRooftopMember In Members
                        m.ExtractFan.SFP = .ExtractFanSFP
                        m.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If

                If .ExchangerSet = True Then
                    For Each m As sysCAVRooftopMember In Members
                        m.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        m.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If

            End With
        Catch ex As Exception
            ' Any exception falls back to the base-class apply. Members already updated before the
            ' exception keep their new values.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(ByVal node As TPDx.XmlWrapper)
        MyBase.Serialise(node)
        If node.Type = XmlWrapper.WRType.Read Then
            ' After a read, InitComponents rebuilds the component references that serialisation
            ' does not restore.
            InitComponents()
        End If
    End Sub
End Class
