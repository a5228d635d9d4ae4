' Models a VRF system with mechanical ventilation in which every served zone has its own member
' carrying fresh-air and extract fans, a heat exchanger, heating, cooling and preheat coils and a
' terminal fan, and turns that model into TPD plant systems. The Zones setter and AddZone keep the
' member list in step with the zone list, and Clone depends on that by assigning zones first and
' then copying component data into the members this creates. Export picks one of three builders
' from the launch client and regulation country. The per-member builders create one TPD system per
' member, while ExportOther creates a single system whose component group is repeated once per
' member. The property-transfer pair reads settings from the first member and writes them back to
' every member.
Imports Karvonite40.API
Imports TPD

Public Class sysVRFMechVent
    Inherits HVACSystem

    <OurCategory("LBL_System")> _
    <System.ComponentModel.Browsable(False)> _
    Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysVRFMechVent
        End Get
    End Property

    ''' <summary>
    ''' Resource lookup used by TypeStr, so the displayed system type follows the resource text, not
    ''' a fixed string.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_VRFWithMechanicalVentilation")
        End Get
    End Property

    <OurCategory("LBL_System")> _
    <System.ComponentModel.Browsable(False)> _
    Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Set(ByVal List As System.Collections.ObjectModel.Collection(Of Zone))
            ' The base setter stores the list first, so the Zones reads below already see the new
            ' collection.
            MyBase.Zones = List
            'Check to see that all members have a zone. If not remove member
            For i As Integer = Members.Count - 1 To 0 Step -1
                Dim m As sysVRFMechVentMember = Members.Item(i)
                If Not Zones.Contains(m.Zone) Then
                    Members.Remove(m)
                End If
            Next
            'Now check if every zone has a member
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones.Item(i)
                ' Every zone in the new list is pointed back at this system, including zones that
                ' already had a member.
                z.System = Me
                Dim found As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members.Item(j).Zone Is z Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    ' Members made here get only their zone. Unlike AddZone, no settings are
                    ' copied from an existing member, and Clone depends on this before it fills
                    ' them in.
                    Dim newmember As New sysVRFMechVentMember(Me, False)
                    newmember.Zone = z
                    Members.Add(newmember)
                End If
            Next
        End Set
        Get
            Return ZonesField
        End Get
    End Property

    ''' <summary>
    ''' Adds a zone only if it is not already listed, and creates a matching member only if none
    ''' refers to it. Zones.Add is called on the collection directly, so the Zones setter and its
    ''' reconciliation do not run.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim found As Boolean = False
            For i As Integer = 0 To Members.Count - 1
                If Members.Item(i).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                Dim newmember As New sysVRFMechVentMember(Me, False)
                newmember.Zone = _zone
                ' With existing members, the new one copies the first member's settings. With no
                ' members it is added bare, holding only its zone.
                If Members.Count > 0 Then
                    Dim ourMember As sysVRFMechVentMember = Members.First
                    newmember.Description = ourMember.Description
                    ' Clones get Nothing for the design-condition and group maps, so group links
                    ' are copied by reference in the lines below, leaving the new member sharing
                    ' the first member's groups.
                    newmember.ExtractFan = ourMember.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
                    newmember.FreshAirFan = ourMember.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)

                    newmember.HeatingCoil = ourMember.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    newmember.CoolingCoil = ourMember.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    newmember.Exchanger = ourMember.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
                    newmember.TerminalFlowRate = ourMember.TerminalFlowRate
                    newmember.PreHeatCoil = ourMember.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
                    newmember.Fan = ourMember.Fan.Clone(Me, Nothing, Nothing, Nothing)

                    If ourMember.ExtractFan.ElecGroup IsNot Nothing Then newmember.ExtractFan.ElecGroup = ourMember.ExtractFan.ElecGroup
                    If ourMember.FreshAirFan.ElecGroup IsNot Nothing Then newmember.FreshAirFan.ElecGroup = ourMember.FreshAirFan.ElecGroup
                    If ourMember.Fan.ElecGroup IsNot Nothing Then newmember.Fan.ElecGroup = ourMember.Fan.ElecGroup

                    If ourMember.HeatingCoil.HeatingGroup IsNot Nothing Then newmember.HeatingCoil.HeatingGroup = ourMember.HeatingCoil.HeatingGroup
                    If ourMember.CoolingCoil.CoolGroup IsNot Nothing Then newmember.CoolingCoil.CoolGroup = ourMember.CoolingCoil.CoolGroup
                    If ourMember.PreHeatCoil.HeatingGroup IsNot Nothing Then newmember.PreHeatCoil.HeatingGroup = ourMember.PreHeatCoil.HeatingGroup

                    ' InitComponents runs after every component is replaced, and the parent links
                    ' below are set after it.
                    newmember.InitComponents()

                    newmember.HeatingCoil.ParentObject = Me
                    newmember.CoolingCoil.ParentObject = Me
                    newmember.Fan.ParentObject = Me
                    newmember.Zone.System = Me
                End If
                Members.Add(newmember)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Held as an Integer and converted to and from the enum by the property, and written as that
    ''' integer by Serialise.
    ''' </summary>
    Private ExtractFanTypeField As Integer = 0

    <OurCategory("LBL_System")> _
    <System.ComponentModel.DisplayName("Part L: Extract Fan Type")>
    Public Property ExtractFanType() As tpdxEnums.ExtractFanType
        Get
            Return ExtractFanTypeField
        End Get

        Set(ByVal Value As tpdxEnums.ExtractFanType)
            ExtractFanTypeField = Value
        End Set
    End Property

    ''' <summary>
    ''' The UKBRStudio client gets one TPD system per member, choosing the NI builder when
    ''' Model.RegsCountry is NI and the UKBR builder otherwise. Every other client gets the single
    ''' grouped system from ExportOther.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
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
    ''' Builds one TPD system per member. Fresh air goes from j1 through the exchanger, an added
    ''' heating coil hc1 and the supply fan to j3, then through the cooling coil, the heating coil
    ''' and a plain terminal fan into the zone. Return air goes from the zone to j4, which feeds
    ''' both j3 for recirculation and the extract fan, which goes back through exchanger port 2 to
    ''' j2.
    ''' </summary>
    Public Sub ExportNIBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        For Each m As sysVRFMechVentMember In Members
            ' Extract flow is made equal to fresh-air flow before the fans are exported, so the
            ' two fans are balanced. This overwrites any extract flow set earlier.
            m.ExtractFan.FlowRate = m.FreshAirFan.FlowRate
            Dim sys As TPD.System = plant.AddSystem()
            ' The member records its TPD system's GUID, which ties the member to the system
            ' created for it.
            m.GUID = sys.GUID
            sys.Multiplicity = m.Multiplicity
            sys.Name = TypeStr & " - " & m.Zone.Name
            Dim j1 As TPD.Junction = sys.AddJunction()
            Dim j2 As TPD.Junction = sys.AddJunction()
            Dim supply As TPD.Fan = m.FreshAirFan.Export(sys, True)
            Dim extract As TPD.Fan = m.ExtractFan.Export(sys, True)
            Dim z As TPD.SystemZone = m.Zone.Export(sys, True)
            Dim ex As TPD.Exchanger = m.Exchanger.Export(sys, True)
            Dim j3 As TPD.Junction = sys.AddJunction()
            Dim j4 As TPD.Junction = sys.AddJunction()
            Dim hc As TPD.HeatingCoil = m.HeatingCoil.Export(sys, True)
            Dim cc As TPD.CoolingCoil = m.CoolingCoil.Export(sys, True)
            Dim fan As TPD.Fan = sys.AddFan()
            ' These coordinates only place items on the schematic. Components exported with DirCCW
            ' are drawn running the other way.
            j3.SetPosition(360, 100)
            j4.SetPosition(360, 200)
            hc.SetPosition(480, 90)
            cc.SetPosition(440, 90)
            fan.SetPosition(520, 90)
            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            ex.SetPosition(160, 100)
            supply.SetPosition(240, 100)
            extract.SetPosition(240, 190)
            z.SetPosition(630, 70)
            extract.SetDirection(tpdDirection.DirCCW)
            j2.SetDirection(tpdDirection.DirCCW)
            j4.SetDirection(tpdDirection.DirCCW)


            Dim cont1 As TPD.Controller = sys.AddController
            Dim cont2 As TPD.Controller = sys.AddController
            Dim contSA1 As TPD.Controller = sys.AddController
            Dim contSA2 As TPD.Controller = sys.AddController
            Dim cont3 As TPD.Controller = sys.AddController
            Dim contCH As TPD.Controller = sys.AddController

            cont1.SetPosition(590, 130)
            cont2.SetPosition(610, 150)
            contSA1.SetPosition(150, 280)
            contSA2.SetPosition(380, 280)
            cont3.SetPosition(265, 250)
            contCH.SetPosition(400, 160)

            Dim hc1 As TPD.HeatingCoil = sys.AddHeatingCoil
            hc1.SetPosition(210, 100)
            ' The same 16.49 value is passed to contSA2's setup below, which senses the duct
            ' leaving this coil.
            hc1.Setpoint.Value = 16.49

            ' These three checks run in order and each one replaces the group set before it. The
            ' heating group wins over the fuel group, which wins over the electric group. With
            ' none set, hc1 has no heating group.
            If m.HeatingCoil.ElecGroup IsNot Nothing Then
                hc1.SetHeatingGroup(m.HeatingCoil.ElecGroup.TPDObject)
            End If

            If m.HeatingCoil.FuelGroup IsNot Nothing Then
                hc1.SetHeatingGroup(m.HeatingCoil.FuelGroup.TPDObject)
            End If

            If m.HeatingCoil.HeatingGroup IsNot Nothing Then
                hc1.SetHeatingGroup(m.HeatingCoil.HeatingGroup.TPDObject)
            End If

            hc1.Duty.Type = TPD.tpdSizedVariable.SizeVirtuals

            ' Port 2 of the exchanger carries the return stream, from duct9 in and out through
            ' duct10 to j2, so both streams pass through it.
            Dim duct0 As TPD.Duct = sys.AddDuct(j1, 1, ex, 1)
            Dim duct1 As TPD.Duct = sys.AddDuct(ex, 1, hc1, 1)
            Dim duct2 As TPD.Duct = sys.AddDuct(hc1, 1, supply, 1)
            Dim duct3 As TPD.Duct = sys.AddDuct(supply, 1, j3, 1)
            Dim duct3b As TPD.Duct = sys.AddDuct(j3, 1, cc, 1)
            Dim duct3a As TPD.Duct = sys.AddDuct(cc, 1, hc, 1)
            Dim duct4 As TPD.Duct = sys.AddDuct(hc, 1, fan, 1)
            Dim duct5 As TPD.Duct = sys.AddDuct(fan, 1, z, 1)
            Dim duct6 As TPD.Duct = sys.AddDuct(z, 1, j4, 1)
            Dim duct7 As TPD.Duct = sys.AddDuct(j4, 1, j3, 1)
            Dim duct8 As TPD.Duct = sys.AddDuct(j4, 1, extract, 1)
            Dim duct9 As TPD.Duct = sys.AddDuct(extract, 1, ex, 2)
            Dim duct10 As TPD.Duct = sys.AddDuct(ex, 2, j2, 1)
            ' These nodes only bend the drawn zone-to-j4 duct.
            duct6.AddNode(730, 100)
            duct6.AddNode(730, 210)



            ' The terminal fan uses the member's TerminalFlowRate and has zero heat gain and unit
            ' efficiency.
            fan.Pressure = 1000
            fan.DesignFlowRate.Value = m.TerminalFlowRate
            fan.HeatGainFactor = 0
            fan.OverallEfficiency.Value = 1


            Dim cona8 As TPD.ControlArc = cont1.AddControlArc(hc)
            cona8.AddNode(490, 140)
            Dim cona9 As TPD.ControlArc = cont2.AddControlArc(cc)
            cona9.AddNode(450, 160)
            ' contCH is chained into cont2, the cooling controller, on port 0.
            Dim contSA1ConA As TPD.ControlArc = contCH.AddChainArc(cont2)
            With contCH
                .ControlType = CType(7, tpdControlType)
                .Setpoint = 0.001
                .Band = 0.001
                contSA1ConA.ControlPort = 0
            End With

            cont3.AddControlArc(ex)

            ' cont3 drives the exchanger and is chained to contCH on port 0, contSA2 on port 1 and
            ' contSA1 on port 2. Changing these ports rewires which input feeds which slot.
            Dim contSA2S As TPD.ControlArc = cont3.AddChainArc(contCH)
            Dim contSA2S1 As TPD.ControlArc = cont3.AddChainArc(contSA1)
            Dim contSA2S2 As TPD.ControlArc = cont3.AddChainArc(contSA2)
            With cont3
                .ControlType = tpdControlType.ctBist
                contSA2S.ControlPort = 0
                contSA2S2.ControlPort = 1
                contSA2S1.ControlPort = 2
            End With

            ' contSA1 senses the extract-to-exchanger duct and contSA2 senses the duct leaving
            ' hc1. tpdxMisc.SetupASCtrl sets up each controller from the named preset and the two
            ' values passed.
            contSA1.SensorArc1 = contSA1.AddSensorArc(duct9)
            tpdxMisc.SetupASCtrl(contSA1, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0.0, 0.0)
            contSA2.SensorArc1 = contSA2.AddSensorArc(duct2)
            tpdxMisc.SetupASCtrl(contSA2, tpdxEnums.CtrlSetup.TempHighZero, 16.49, 1.0)
            ex.Flags = ex.Flags Or 1
            ' Both zone controllers sense port 1 of the zone. cont2 is set up as ThermUL and
            ' drives the cooling coil, and cont1 is set up as ThermLL and drives the heating coil.
            Dim sArc6 As TPD.SensorArc = cont2.AddSensorArcToComponent(z, 1)
            sArc6.AddNode(645, 160)
            cont2.SensorArc1 = sArc6
            tpdxMisc.SetupASCtrl(cont2, tpdxEnums.CtrlSetup.ThermUL, 0.0, 1.0)
            Dim sArc7 As TPD.SensorArc = cont1.AddSensorArcToComponent(z, 1)
            sArc7.AddNode(645, 140)
            cont1.SensorArc1 = sArc7
            tpdxMisc.SetupASCtrl(cont1, tpdxEnums.CtrlSetup.ThermLL, 0.0, 1.0)
            ' Day-type indices run from 1 to the count. Every controller is added to every
            ' calendar day type.
            For i = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                Dim dayt As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(i)
                cont2.AddDayType(dayt)
                cont1.AddDayType(dayt)
                contSA1.AddDayType(dayt)
                contSA2.AddDayType(dayt)
                cont3.AddDayType(dayt)
                contCH.AddDayType(dayt)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds one TPD system per member with the same layout as ExportNIBR, with three differences.
    ''' There is no added hc1 and no contCH. An optional preheat coil sits before the exchanger.
    ''' Controllers are set up through their properties rather than through tpdxMisc.
    ''' </summary>
    Public Sub ExportUKBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        For Each m As sysVRFMechVentMember In Members
            m.ExtractFan.FlowRate = m.FreshAirFan.FlowRate
            Dim sys As TPD.System = plant.AddSystem()
            m.GUID = sys.GUID
            sys.Multiplicity = m.Multiplicity
            Dim j1 As TPD.Junction = Nothing
            Dim j2 As TPD.Junction = Nothing
            Dim j3 As TPD.Junction = Nothing
            Dim j4 As TPD.Junction = Nothing
            Dim hc As TPD.HeatingCoil = Nothing
            Dim cc As TPD.CoolingCoil = Nothing
            Dim ex As TPD.Exchanger = Nothing
            Dim supply As TPD.Fan = Nothing
            Dim extract As TPD.Fan = Nothing
            Dim fan As TPD.Fan = Nothing
            Dim z As TPD.SystemZone = Nothing
            Dim hc1 As TPD.HeatingCoil = Nothing

            Dim cont1 As TPD.Controller = Nothing
            Dim cont2 As TPD.Controller = Nothing
            Dim contSA1 As TPD.Controller = Nothing
            Dim contSA2 As TPD.Controller = Nothing
            Dim cont3 As TPD.Controller = Nothing

            Dim contSA1ConA As TPD.ControlArc = Nothing

            Dim sArc1 As TPD.SensorArc = Nothing
            Dim sArc2 As TPD.SensorArc = Nothing
            Dim sArc3 As TPD.SensorArc = Nothing
            Dim sArc4 As TPD.SensorArc = Nothing
            Dim sArc5 As TPD.SensorArc = Nothing
            Dim sArc6 As TPD.SensorArc = Nothing

            Dim duct0 As TPD.Duct = Nothing
            Dim duct1 As TPD.Duct = Nothing
            Dim duct2 As TPD.Duct = Nothing
            Dim duct3 As TPD.Duct = Nothing


            sys.Name = TypeStr & " - " & m.Zone.Name
            j1 = sys.AddJunction()
            j2 = sys.AddJunction()
            supply = m.FreshAirFan.Export(sys, True)
            extract = m.ExtractFan.Export(sys, True)
            z = m.Zone.Export(sys, True)
            ex = m.Exchanger.Export(sys, True)
            j3 = sys.AddJunction()
            j4 = sys.AddJunction()
            hc = m.HeatingCoil.Export(sys, True)
            cc = m.CoolingCoil.Export(sys, True)
            fan = sys.AddFan()
            cont1 = sys.AddController
            cont2 = sys.AddController
            j3.SetPosition(360, 100)
            j4.SetPosition(360, 200)

            hc.SetPosition(480, 90)
            cc.SetPosition(440, 90)
            fan.SetPosition(520, 90)
            cont1.SetPosition(590, 130)
            cont2.SetPosition(610, 150)
            j4.SetDirection(TPD.tpdDirection.DirCCW)
            contSA1 = sys.AddController
            contSA2 = sys.AddController
            cont3 = sys.AddController
            contSA1.SetPosition(150, 280)
            contSA2.SetPosition(380, 280)
            cont3.SetPosition(265, 250)

            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            ex.SetPosition(160, 100)
            supply.SetPosition(240, 100)
            extract.SetPosition(240, 190)
            z.SetPosition(630, 70)
            extract.SetDirection(tpdDirection.DirCCW)
            j2.SetDirection(tpdDirection.DirCCW)

            ' With preheat enabled, the path is j1 to preheat coil to exchanger. Otherwise j1
            ' feeds the exchanger directly. Either way duct1 is the duct entering the exchanger,
            ' which contSA1 senses below.
            If m.PreHeatCoil.Enabled Then
                hc1 = m.PreHeatCoil.Export(sys, True)
                hc1.SetPosition(130, 100)
                duct0 = sys.AddDuct(j1, 1, hc1, 1)
                duct1 = sys.AddDuct(hc1, 1, ex, 1)
            Else
                duct1 = sys.AddDuct(j1, 1, ex, 1)
            End If

            duct2 = sys.AddDuct(ex, 1, supply, 1)
            duct3 = sys.AddDuct(supply, 1, j3, 1)
            Dim duct3b As TPD.Duct = sys.AddDuct(j3, 1, cc, 1)

            Dim duct3a As TPD.Duct = sys.AddDuct(cc, 1, hc, 1)
            Dim duct4 As TPD.Duct = sys.AddDuct(hc, 1, fan, 1)
            Dim duct5 As TPD.Duct = sys.AddDuct(fan, 1, z, 1)
            Dim duct6 As TPD.Duct = sys.AddDuct(z, 1, j4, 1)
            Dim duct7 As TPD.Duct = sys.AddDuct(j4, 1, j3, 1)
            Dim duct8 As TPD.Duct = sys.AddDuct(j4, 1, extract, 1)
            Dim duct9 As TPD.Duct = sys.AddDuct(extract, 1, ex, 2)
            Dim duct10 As TPD.Duct = sys.AddDuct(ex, 2, j2, 1)
            duct6.AddNode(730, 100)
            duct6.AddNode(730, 210)

            fan.Pressure = 1000
            fan.DesignFlowRate.Value = m.TerminalFlowRate
            fan.HeatGainFactor = 0
            fan.OverallEfficiency.Value = 1

            Dim cona8 As TPD.ControlArc = cont1.AddControlArc(hc)
            Dim cona9 As TPD.ControlArc = cont2.AddControlArc(cc)

            cont3.AddControlArc(ex)
            ' cont3 is chained to contSA1 and contSA2 without setting ports, unlike ExportNIBR.
            cont3.AddChainArc(contSA1)
            cont3.AddChainArc(contSA2)

            sArc1 = cont1.AddSensorArcToComponent(z, 1)
            sArc2 = cont2.AddSensorArcToComponent(z, 1)

            ' contSA1 reads the two streams entering the exchanger, duct1 on the fresh side and
            ' duct9 on the return side. contSA2 reads the ducts on either side of the cooling
            ' coil, duct3b before it and duct3a after it.
            sArc3 = contSA1.AddSensorArc(duct1)
            sArc4 = contSA1.AddSensorArc(duct9)
            sArc5 = contSA2.AddSensorArc(duct3a)
            sArc6 = contSA2.AddSensorArc(duct3b)

            cona8.AddNode(490, 140)
            cona9.AddNode(450, 160)
            sArc2.AddNode(645, 160)
            sArc1.AddNode(645, 140)

            ' cont2 drives the cooling coil from the zone's TC preset with gradient 1, and cont1
            ' drives the heating coil from the zone temperature preset with gradient -1. Both give
            ' outputs between 0 and 1 across a band of 1.
            With cont2
                .Band = 1
                .ControlType = tpdControlType.ctRangeInput
                .Gradient = 1
                .Max = 1
                .Min = 0

                .SensorArc1 = sArc2
                .SensorType = tpdSensorType.stRange
                .SensorPresetType = tpdSensorPresetType.spSelectZoneTC
            End With

            With cont1
                .Band = 1
                .ControlType = tpdControlType.ctRangeInput
                .Gradient = -1
                .Max = 1
                .Min = 0

                .SensorArc1 = sArc1
                .SensorType = tpdSensorType.stRange
                .SensorPresetType = tpdSensorPresetType.spSelectZoneTemp
            End With
            cont3.ControlType = tpdControlType.ctSelectZone
            ' The two on/off controllers differ only in setpoint (1 for contSA1, 0 for contSA2)
            ' and in the duct pairs they compare.
            With contSA1
                .ControlType = tpdControlType.ctOnOffInput
                .Setpoint = 1
                .Band = 1
                .Gradient = 1
                .Max = 1
                .Min = 0

                .SensorArc1 = sArc3
                .SensorArc2 = sArc4
                .SensorType = tpdSensorType.stOnOffFromFan
            End With
            With contSA2
                .ControlType = tpdControlType.ctOnOffInput
                .Setpoint = 0
                .Band = 1
                .Gradient = 1
                .Max = 1
                .Min = 0
                .SensorArc1 = sArc5
                .SensorArc2 = sArc6
                .SensorType = tpdSensorType.stOnOffFromFan
            End With
            Dim dayType As TPD.PlantDayType
            ' Uses the calendar from doc.EnergyCentre, where ExportNIBR uses the calendar of
            ' plant's energy centre.
            For i = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
                dayType = doc.EnergyCentre.GetCalendar().GetDayType(i)

                cont2.AddDayType(dayType)
                cont1.AddDayType(dayType)
                contSA1.AddDayType(dayType)
                contSA2.AddDayType(dayType)
                cont3.AddDayType(dayType)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds one TPD system for the whole VRF system. The GUID is stored on the system, not on
    ''' members, and the name uses the system's own Name. Placeholder fans and a zone are grouped
    ''' and repeated once per member, and each member's data is then exported into its own copy.
    ''' Members.Item(0) means at least one member is needed, and the exchanger and preheat settings
    ''' come from that first member only.
    ''' </summary>
    Public Sub ExportOther(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        Dim sys As TPD.System = plant.AddSystem()
        GUID = sys.GUID
        Dim j1 As TPD.Junction = Nothing
        Dim j2 As TPD.Junction = Nothing
        Dim ex As TPD.Exchanger = Nothing
        Dim supply As TPD.Fan = Nothing
        Dim extract As TPD.Fan = Nothing
        Dim z As TPD.SystemZone = Nothing
        Dim hc1 As TPD.HeatingCoil = Nothing

        Dim cont1 As TPD.Controller = Nothing
        Dim cont2 As TPD.Controller = Nothing
        Dim cont3 As TPD.Controller = Nothing

        Dim sArc1 As TPD.SensorArc = Nothing
        Dim sArc2 As TPD.SensorArc = Nothing
        Dim sArc3 As TPD.SensorArc = Nothing

        Dim duct0 As TPD.Duct = Nothing
        Dim duct3b As TPD.Duct = Nothing

        sys.Name = TypeStr & " - " & Name
        j1 = sys.AddJunction()
        j2 = sys.AddJunction()
        Dim m As sysVRFMechVentMember = Members.Item(0)


        ' Supply fan, extract fan and zone are added empty here. Their real settings are written
        ' into each group copy in the loop below.
        supply = sys.AddFan()
        extract = sys.AddFan()
        z = sys.AddSystemZone()
        ex = m.Exchanger.Export(sys, True)
        j1.SetPosition(100, 110)
        j2.SetPosition(100, 190)
        ex.SetPosition(160, 100)
        supply.SetPosition(240, 100)
        extract.SetPosition(240, 190)
        z.SetPosition(630, 70)
        extract.SetDirection(tpdDirection.DirCCW)
        j2.SetDirection(tpdDirection.DirCCW)
        If m.PreHeatCoil.Enabled Then
            hc1 = m.PreHeatCoil.Export(sys, True)
            hc1.SetPosition(130, 100)
            duct0 = sys.AddDuct(j1, 1, hc1, 1)
            duct3b = sys.AddDuct(hc1, 1, ex, 1)
        Else
            duct3b = sys.AddDuct(j1, 1, ex, 1)
        End If

        ' Supply air goes straight into the zone. Return air goes from the zone through the
        ' extract fan back into exchanger port 2 and out to j2.
        sys.AddDuct(ex, 1, supply, 1)
        sys.AddDuct(supply, 1, z, 1)
        Dim duct5 As TPD.Duct = sys.AddDuct(z, 1, extract, 1)
        Dim duct6 As TPD.Duct = sys.AddDuct(extract, 1, ex, 2)
        sys.AddDuct(ex, 2, j2, 1)
        duct5.AddNode(730, 100)
        duct5.AddNode(730, 210)

        cont1 = sys.AddController
        cont2 = sys.AddController
        cont3 = sys.AddController
        ' cont3 drives the exchanger, chained to cont1 and cont2. cont1 compares the duct entering
        ' the exchanger with the extract-to-exchanger duct, and cont2 reads port 1 of the zone.
        cont3.AddControlArc(ex)
        cont3.AddChainArc(cont1)
        cont3.AddChainArc(cont2)
        sArc1 = cont1.AddSensorArc(duct3b)
        sArc2 = cont1.AddSensorArc(duct6)
        sArc3 = cont2.AddSensorArcToComponent(z, 1)


        cont3.ControlType = tpdControlType.ctSelectZone

        With cont1
            .ControlType = tpdControlType.ctOnOffInput
            .Setpoint = 1
            .Band = 1
            .Gradient = 1
            .Max = 1
            .Min = 0
            .SensorArc1 = sArc1
            .SensorArc2 = sArc2
            .SensorType = tpdSensorType.stOnOffFromFan
        End With
        With cont2
            .Band = 1
            .ControlType = tpdControlType.ctRangeInput
            .Gradient = -1
            .Max = 1
            .Min = 0
            .SensorArc1 = sArc3
            .SensorType = tpdSensorType.stRange
            .SensorPresetType = tpdSensorPresetType.spSelectZoneTC
            .Setpoint = -1
        End With


        cont1.SetPosition(150, 280)
        cont2.SetPosition(380, 280)
        cont3.SetPosition(265, 250)
        Dim dayType As TPD.PlantDayType
        For i = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
            dayType = doc.EnergyCentre.GetCalendar().GetDayType(i)
            cont1.AddDayType(dayType)
            cont2.AddDayType(dayType)

            cont3.AddDayType(dayType)
        Next
        'Add component group with multiplicity set by the number of members
        Dim GroupArray(5) As TPD.SystemComponent
        GroupArray(0) = j1
        GroupArray(1) = j2
        GroupArray(2) = ex
        GroupArray(3) = supply
        GroupArray(4) = extract
        GroupArray(5) = z
        Dim GroupSize As Int16 = 6
        If m.PreHeatCoil.Enabled Then
            ' ReDim Preserve keeps the six entries already set and adds a seventh slot. GroupSize
            ' tracks the length, and the member loop uses it as the stride.
            ReDim Preserve GroupArray(6)
            GroupArray(6) = hc1
            GroupSize = 7
        End If

        Dim contArray(2) As TPD.Controller
        contArray(0) = cont1
        contArray(1) = cont2
        contArray(2) = cont3

        Dim grp As TPD.ComponentGroup = sys.AddGroup(GroupArray, contArray)
        ' The group is repeated once per member. For example, with 3 members and preheat off, the
        ' group holds 3 copies of 6 components.
        grp.SetMultiplicity(Members.Count)

        'Pass properties into group members
        For Each m In Members

            m.ExtractFan.FlowRate = m.FreshAirFan.FlowRate

            'Export to TPD

            Dim tSupplyFan As TPD.Fan = m.FreshAirFan.Export(grp.GetComponent((Members.IndexOf(m) * GroupSize) + 4), False)
            Dim tExtractFan As TPD.Fan = m.ExtractFan.Export(grp.GetComponent((Members.IndexOf(m) * GroupSize) + 5), False)

            Dim tZone As TPD.SystemZone = m.Zone.Export(grp.GetComponent((Members.IndexOf(m) * GroupSize) + 6), False)

            ' The terminal is a fan coil unit built from the member's fan and coils and exported
            ' into the zone copy as a DX coil unit. It is set as a terminal both by construction
            ' and by the ZonePosition assignment below.
            Dim tTerm As TPD.DXCoilUnit = New compFanCoilUnit(m, m.Fan, m.HeatingCoil, m.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, True).Export(tZone, True)
            ' A sized terminal fan gets the design conditions of the heating and cooling coils,
            ' when set, added to its design flow rate.
            If m.Fan.FanType = tpdxEnums.FanType.Sized Then

                If m.HeatingCoil.DesignCondition IsNot Nothing Then
                    tTerm.DesignFlowRate.AddDesignCondition(m.HeatingCoil.DesignCondition.TPDObject)
                End If

                If m.CoolingCoil.DesignCondition IsNot Nothing Then
                    tTerm.DesignFlowRate.AddDesignCondition(m.CoolingCoil.DesignCondition.TPDObject)
                End If


            End If

            ' When the fresh-air fan is sized, both the supply and extract fan copies are switched
            ' to sized flow.
            If m.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                tSupplyFan.DesignFlowType = tpdFlowRateType.FlowSize
                tExtractFan.DesignFlowType = tpdFlowRateType.FlowSize
            End If
            If m.Fan.FanType = tpdxEnums.FanType.Sized Then
                ' A sized terminal fan sets both zone flow sizing values to the fan's
                ' SizingDeltaT.
                tZone.FlowRate.SizeValue1 = m.Fan.SizingDeltaT
                tZone.FlowRate.SizeValue2 = m.Fan.SizingDeltaT
            End If

            ' This runs once per member on the single shared system, so the system ends up with
            ' the last member's multiplicity.
            sys.Multiplicity = m.Multiplicity

            tTerm.ZonePosition = tpdZoneComponentPosition.tpdZoneComponentTerminal

        Next

    End Sub

    ''' <summary>
    ''' Assigning Zones on the new object runs the setter, which creates an empty member for each
    ''' mapped zone. Each new member is then filled from the original member found by its zone's
    ''' GUID. The zone lookup throws if a zone's GUID is not a key in zoneLookup.
    ''' </summary>
    Public Overrides Function Clone(ByVal zoneLookup As System.Collections.Generic.Dictionary(Of String, Zone), ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim retobj As New sysVRFMechVent
        retobj.Description = Description
        retobj.Multiplicity = Multiplicity
        retobj.Name = Name
        retobj.GUID = GUID
        retobj.ExcludeFromExport = ExcludeFromExport
        retobj.ExtractFanType = ExtractFanType

        Dim col As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Zones
            col.Add(zoneLookup(z.GUID))
        Next
        retobj.Zones = col
        'Now clone the members...
        For Each m As sysVRFMechVentMember In retobj.Members
            Dim ourMember As sysVRFMechVentMember = FindMemberByGUID(m.Zone.GUID)
            m.Description = ourMember.Description
            ' Unlike AddZone, component clones get the dcs and grps maps, so that cloned
            ' components can link to mapped design conditions and groups.
            m.ExtractFan = ourMember.ExtractFan.Clone(retobj, Nothing, dcs, grps)
            m.FreshAirFan = ourMember.FreshAirFan.Clone(retobj, Nothing, dcs, grps)

            m.HeatingCoil = ourMember.HeatingCoil.Clone(retobj, Nothing, dcs, grps)
            m.CoolingCoil = ourMember.CoolingCoil.Clone(retobj, Nothing, dcs, grps)
            m.Exchanger = ourMember.Exchanger.Clone(retobj, Nothing, dcs, grps)
            m.TerminalFlowRate = ourMember.TerminalFlowRate
            m.PreHeatCoil = ourMember.PreHeatCoil.Clone(retobj, Nothing, dcs, grps)
            m.Fan = ourMember.Fan.Clone(retobj, Nothing, dcs, grps)
            ' InitComponents runs after all components are replaced, and the parent links are set
            ' after it, as in AddZone.
            m.InitComponents()
            m.HeatingCoil.ParentObject = retobj
            m.CoolingCoil.ParentObject = retobj

            m.Fan.ParentObject = retobj
            m.Zone.System = retobj
        Next
        'Clone the regulation data structures
        If RegsObject IsNot Nothing Then retobj.RegsObject = RegsObject.Clone
        Return retobj

    End Function

    ''' <summary>
    ''' Reads the first member's settings into the shared store. Any exception, including one from
    ''' reading the first member, makes the base implementation run instead.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try

            Dim m As sysVRFMechVentMember = Members.Item(0)

            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = m.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = m.FreshAirFan.HeatGainFactor
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor
            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = m.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = m.Exchanger.LatentEfficiency
            PropertyTransferStore.TerminalFanSet = True
            ' Only the flow value matching the fan type is stored. A sized fan stores no flow
            ' value, and in every case the type itself is stored below.
            If m.Fan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = m.Fan.FlowRateACH
            ElseIf m.Fan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = m.Fan.FlowRatePerMetreSq
            ElseIf m.Fan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = m.Fan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = m.Fan.SFP
            PropertyTransferStore.TerminalFanHeatGain = m.Fan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = m.Fan.FanType
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then PropertyTransferStore.AmendForUKBR()
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the store back to every member, one component set at a time, guarded by each Set
    ''' flag. Any exception falls back to the base implementation, and members updated before the
    ''' failure keep their new values.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With PropertyTransferStore
                If .SupplyFanSet Then
                    For Each m As sysVRFMechVentMember In Members
                        m.FreshAirFan.SFP = .SupplyFanSFP
                        m.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each m As sysVRFMechVentMember In Members
                        m.ExtractFan.SFP = .ExtractFanSFP
                        m.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each m As sysVRFMechVentMember In Members
                        m.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        m.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
                If .TerminalFanSet Then
                    For Each m As sysVRFMechVentMember In Members
                        m.Fan.SFP = .TerminalFanSFP

                        ' A zero in any of the three flow fields is skipped, so that member's
                        ' existing value stays. For example, ACH 0 with flow rate 50 changes only
                        ' FlowRate.
                        If .TerminalFanFlowRateACH <> 0 Then m.Fan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then m.Fan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then m.Fan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        m.Fan.HeatGainFactor = .TerminalFanHeatGain
                        m.Fan.FanType = .TerminalFanFlowSizeType
                    Next
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' The base data is handled first, then ExtractFanType as its integer value. When reading,
    ''' InitComponents runs afterwards so the components are set up from the loaded data.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("ExtractFanType", ExtractFanTypeField)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class
